' Turns one ticket's loaded DataTables into fixed-column MIRIBEX design ticket text, and supplies
' a word-wrap helper and a generic formatter that returns a fixed message. The design formatter
' copies the first ticket row into locals, then appends header, caller, location, grid, polygon
' and scope lines into a single StringBuilder in print order. Depending on its two flags it then
' appends member, delivery, polygon, verify and response tables. Both the work scope and the
' member code list go through DOWRAP, so their continuation lines carry the same column prefix as
' the first line.
Option Strict Off
Option Explicit On

Partial Public Class CTicketData
	
    ''' <summary>
    ''' Builds the MIRIBEX design ticket text from the loaded tables. Only the first row of
    ''' m_DT_Ticket is read, so that table must hold at least one row. m_DT_Ticket_Members and
    ''' m_DT_Ticket_Polygons are walked without a Nothing check and must be set. The delivery,
    ''' verify and response tables may be Nothing. bShowDetailData adds the member, polygon, verify
    ''' and response tables and also turns on deliveries.
    ''' </summary>
    Private Function GetFormattedTicket_MIRIBEX_DESIGN(ByRef theAppData As AppData, ByVal bShowDetailData As Boolean, ByVal bShowDeliveries As Boolean) As String
        Dim rowCurrent As DataRow
        Dim readback As String
        Dim bMeet As Boolean
        Dim st_to_address As String
        Dim boring As String
        Dim oper As String
        Dim On_Going_Job As String
        Dim rr As String
        Const WRIRoW_UE As String = "N"
        Dim cross2 As String
        Dim cross1 As String
        Dim first_name As String
        Dim longitude As String
        Dim name As String
        Dim coord As String
        Dim c2_direction As String
        Dim c1_direction As String
        Dim rowMember As DataRow
        Dim rowDelivery As DataRow
        Dim rowPolygon As DataRow
        Dim rowVerify As DataRow
        Dim rowResponse As DataRow
        Dim respType As CResponseType
        Dim LOCID As String
        Dim DateOriginal As Date
        Dim DateCompleted As Date
        Dim DateReplyBy As Date
        Dim TicketRev As String
        Dim op As String
        Dim TicketPriority As String
        Dim TicketType As String
        Dim TicketNo As String
        Dim street As String
        Dim st_from_address As String
        Dim done_for As String
        Dim address As String
        Dim DateDateDue As Date
        Dim DateStartDate As Date
        Dim CallerName As String
        Dim CallerPhone As String
        Dim CallerPhoneExt As String
        Dim Contact As String
        Dim ContactPhone As String
        Dim ContactPhoneExt As String
        Dim Fax As String
        Dim Email As String
        Dim County As String
        Dim Place As String
        Dim Latitude As String
        Dim SubDivision As String
        Dim Location As String
        Dim LineType As String
        Dim Original_Locator As String
        Dim Original_Ticket_No As String
        Dim Original_Date As Date
        
        Dim vertices As String
        Dim oMapExt As TicketSearch.PolyMap.MapRect
        Dim oMapPoly As TicketSearch.PolyMap.MapPoly
        
        Dim i As Integer
        Dim sMembers As System.Text.StringBuilder
        
        '----------------------------------------------------------------------------------------
        'this format is based on the MIRIBEX Design Ticket Type format
        '----------------------------------------------------------------------------------------
        
        Dim sb1 As System.Text.StringBuilder
        
        ' The 4096 capacity is only a starting size, and the builder grows when a long detail
        ' section is appended.
        sb1 = New System.Text.StringBuilder(4096)
        
        '--------parse out some waiting fields to make usage more understandable---------------------------
        rowCurrent = m_DT_Ticket.Rows(0)
        ' CStr, CDate and CBool throw on DBNull, so every column read here without an IsDBNull
        ' test must hold a value. Only remarks, location and original_ticket are tested.
        DateCompleted = CDate(rowCurrent.Item("completed"))
        DateOriginal = CDate(rowCurrent.Item("started"))
        DateStartDate = CDate(rowCurrent.Item("replace_by_date"))
        TicketNo = CStr(rowCurrent.Item("ticket"))
        TicketRev = CStr(rowCurrent.Item("revision"))
        TicketPriority = CStr(rowCurrent.Item("priority"))
        TicketType = CStr(rowCurrent.Item("type"))
        LineType = CStr(rowCurrent.Item("category"))
        LOCID = CStr(rowCurrent.Item("lookup"))
        ' When set, this flag appends " MEET" to the end of the first header line.
        bMeet = CBool(rowCurrent.Item("meet"))
        op = CStr(rowCurrent.Item("uob")).ToUpper
        oper = CStr(rowCurrent.Item("account"))
        ' These defaults keep the "Org Tkt" line printable when there is no original ticket.
        ' Original_Date then stays at the Date default, which prints as "01/01/01  00:00".
        Original_Ticket_No = ""
        Original_Locator = ""
        
        DateDateDue = CDate(rowCurrent.Item("work_date"))
        DateReplyBy = CDate(rowCurrent.Item("expires"))
        first_name = CStr(rowCurrent.Item("name"))
        CallerName = CStr(rowCurrent.Item("caller"))
        CallerPhone = CStr(rowCurrent.Item("caller_phone"))
        CallerPhoneExt = CStr(rowCurrent.Item("caller_phone_ext"))
        Contact = CStr(rowCurrent.Item("contact"))
        ContactPhone = CStr(rowCurrent.Item("contact_phone"))
        ContactPhoneExt = CStr(rowCurrent.Item("contact_phone_ext"))
        Fax = CStr(rowCurrent.Item("fax"))
        Email = CStr(rowCurrent.Item("email"))
        County = CStr(rowCurrent.Item("county"))
        Place = CStr(rowCurrent.Item("place"))
        Latitude = CStr(rowCurrent.Item("latitude"))
        longitude = CStr(rowCurrent.Item("longitude"))
        Dim do_type As String = CStr(rowCurrent.Item("work_type"))
        st_from_address = CStr(rowCurrent.Item("st_from_address")).Trim()
        st_to_address = CStr(rowCurrent.Item("st_to_address")).Trim()
        done_for = CStr(rowCurrent.Item("done_for"))
        address = st_from_address
        street = CStr(rowCurrent.Item("street"))
        cross1 = CStr(rowCurrent.Item("cross1")).Trim()
        c1_direction = CStr(rowCurrent.Item("c1_direction"))
        cross2 = CStr(rowCurrent.Item("cross2")).Trim()
        c2_direction = CStr(rowCurrent.Item("c2_direction"))
        
        '++ MIRIBEX Additiongs
        SubDivision = CStr(rowCurrent.Item("subdivision"))
        Dim lots As String = CStr(rowCurrent.Item("lot_numbers"))
        Location = ""
        boring = "N"
        On_Going_Job = "N"
        rr = "N"
        coord = ""
        ' A remarks column that is DBNull leaves this value as "", and so does a missing location.
        ' Both columns are read only after the null test.
        If Not IsDBNull(rowCurrent.Item("remarks")) Then coord = CStr(rowCurrent.Item("remarks")).Trim()
        If Not IsDBNull(rowCurrent.Item("location")) Then Location = CStr(rowCurrent.Item("location"))
        ' Each of these three flags is stored as a "Y" or "N" character for printing, and each
        ' defaults to "N".
        If CBool(rowCurrent.Item("boring")) Then boring = "Y"
        If CBool(rowCurrent.Item("on_going_job")) Then On_Going_Job = "Y"
        If CBool(rowCurrent.Item("rr")) Then rr = "Y"
        ' A range is printed only when there is a different, non-empty end address. From "100" to
        ' "120" gives "100-120". From "100" to "" or "100" to "100" gives "100".
        If st_to_address.Length > 0 And st_from_address <> st_to_address Then
            address = String.Format("{0}-{1}", st_from_address, st_to_address)
        End If
        
        ' The original date and account are read only when original_ticket is non-null and
        ' non-blank after trimming. Otherwise those columns are never touched, even if they are
        ' null.
        If Not IsDBNull(rowCurrent.Item("original_ticket")) Then
            Original_Ticket_No = CStr(rowCurrent.Item("original_ticket")).Trim
            If Original_Ticket_No.Length > 0 Then
                Original_Date = CDate(rowCurrent.Item("original_date"))
                Original_Locator = CStr(rowCurrent.Item("original_account"))
            End If
        End If
        
        'Begin Code Generation for the ticket
        sb1.AppendFormat("MBRCOD 00001 MIRIBEXa {0} {1}-{2} {3} {4} {5}", _
            DateCompleted.ToString("MM/dd/yy HH:mm:ss"), _
            TicketNo, _
            TicketRev, _
            TicketPriority, _
            TicketType, _
            LineType)
        ' The header line and the flag suffix are followed by two CRLFs, which leaves a blank line
        ' before the "Design" banner.
        If bMeet Then sb1.Append(" MEET")
        sb1.Append(vbCrLf)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("**** Design ****{0}", vbCrLf)
        sb1.AppendFormat("Ticket  : {0}  Rcvd: {1}   Oper: {2}   Rev: {3}", _
            TicketNo, _
            DateOriginal.ToString("MM/dd/yy  HH:mm"), _
            oper, _
            TicketRev)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("Org Tkt : {0}  Rcvd: {1}   Oper: {2}", _
            Original_Ticket_No, _
            Original_Date.ToString("MM/dd/yy  HH:mm"), _
            Original_Locator)
        sb1.Append(vbCrLf)
        ' The day count in this line is fixed text. The date in parentheses comes from the
        ' work_date column.
        sb1.AppendFormat("Facility owners are requested to respond within 14 calendar days ({0})", DateDateDue.ToString("MM/dd/yy"))
        sb1.Append(vbCrLf)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("Design start: {0}  Construction start: {1}", _
            DateStartDate.ToString("MM/dd/yy"), _
            DateReplyBy.ToString("MM/dd/yy"))
        sb1.Append(vbCrLf)
        sb1.Append(vbCrLf)
        ' The alignment {0,-35:G} left-justifies the firm name in 35 columns, so "Caller:" starts
        ' in the same column on every ticket unless the name is longer than that.
        sb1.AppendFormat("Firm    : {0,-35:G} Caller: {1}", first_name, CallerName)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("Phone   : {0}  Ext: {1,-12:G}     Fax   : {2}", _
            HELPER_FormatPhone(CallerPhone), _
            CallerPhoneExt, _
            HELPER_FormatPhone(Fax))
        sb1.Append(vbCrLf)
        sb1.AppendFormat("E-mail  : {0}", Email)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("Contact: {0,-30:G} Number: {1}", Contact, HELPER_FormatPhone(ContactPhone))
        sb1.Append(vbCrLf)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("County  : {0,-15:G}   Place : {1}", County, Place)
        sb1.Append(vbCrLf)
        sb1.Append(vbCrLf)
        sb1.Append("Grids   :")
            
        'now do the grid numbers and the polygons
        i = 1
        ' Grid names are printed five to a line. The sixth name starts a new line with an indented
        ' ":" prefix, so 7 grids print as 5 on the first line and 2 on the second.
        Dim iGridOnLine As Integer = 0
        For Each rowPolygon In m_DT_Ticket_Polygons.Rows
            ' The line break happens before the sixth name is added, not after the fifth. This way
            ' no empty continuation line is left when the count is an exact multiple of five.
            If iGridOnLine = 5 Then
                sb1.Append(vbCrLf)
                sb1.Append("        :")
                iGridOnLine = 0
            End If
            sb1.Append(" ")
            sb1.Append(CStr(rowPolygon.Item("name")))
            iGridOnLine = iGridOnLine + 1
        Next
        ' This break ends the last grid line. "Grids   :" is still closed by a line break when the
        ' polygon table is empty.
        sb1.Append(vbCrLf)
            
        vertices = Me.GetTicketShapeVertexString

        ' An empty vertex string skips both Polygon lines, and then no map objects are created.
        If vertices.Length > 0 Then
            oMapPoly = New TicketSearch.PolyMap.MapPoly(vertices)
            ' The extent is the bounding rectangle of the parsed polygon, and its four edges
            ' supply the corner values below.
            oMapExt = oMapPoly.Extent(Nothing)

            ' The pattern rounds each value to six decimal places, for example 41.1234567 becomes
            ' "41.123457". Latitude-side values use two integer placeholders and longitude-side
            ' values use three.
            Dim bboxtop As String = Format(oMapExt.Bottom, "##.#####0")
            Dim bboxbot As String = Format(oMapExt.Top, "##.#####0")
            Dim bboxleft As String = Format(oMapExt.Left, "###.#####0")
            Dim bboxright As String = Format(oMapExt.Right, "###.#####0")

            ' The first line pairs the value formatted from Top with the left and then the right
            ' edge. The second line pairs the value formatted from Bottom with the right and then
            ' the left edge, so the four corners are printed in a loop order.
            sb1.AppendFormat("Polygon : {0}/{1} {2}/{3}", bboxbot, bboxleft, bboxbot, bboxright)
            sb1.Append(vbCrLf)

            sb1.AppendFormat("        : {0}/{1} {2}/{3}", bboxtop, bboxright, bboxtop, bboxleft)
            sb1.Append(vbCrLf)
        End If
        
        sb1.AppendFormat("Lat     : {0,-10:G}    Long: {1}", Latitude, longitude)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("Work Typ: {0,-26:G}      Client/Owner: {1}", do_type, done_for)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("Address : {0}", address)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("Street  : {0}", street)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("1st x-st: Dir {0} of {1}", c1_direction, cross1)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("2nd x-st: Dir {0} of {1}", c2_direction, cross2)
        sb1.Append(vbCrLf)
        sb1.AppendFormat("Subdivsn: {0,-25:G}  Lots: {1}", SubDivision, lots)
        sb1.Append(vbCrLf)
        
        sb1.Append("WrkScope: ")
        ' DOWRAP breaks the scope text at width 70 and starts each continuation line with a blank
        ' label and a colon, so wrapped text lines up under the first line.
        sb1.Append(DOWRAP(Location, 70, "        : "))
        sb1.Append(vbCrLf)
        ' The constant makes this line always print "N". No column is consulted for it.
        sb1.AppendFormat("Working In Road Right of Way or Utility Easement: {0}", WRIRoW_UE)
        sb1.Append(vbCrLf)
                
        sb1.Append("Members : ")
        sMembers = New System.Text.StringBuilder(512)
        For Each rowMember In m_DT_Ticket_Members.Rows
            ' Only members whose show flag is set are listed. Each code is trimmed and preceded by
            ' a space, which gives " AAA BBB"; DOWRAP trims the leading space.
            If CBool(rowMember.Item("show")) Then sMembers.AppendFormat(" {0}", CStr(rowMember.Item("code")).Trim())
        Next
        sb1.Append(DOWRAP(sMembers.ToString(), 70, "Members : "))
        sb1.Append(vbCrLf)
        
        If bShowDetailData Then
            sb1.Append(vbCrLf)
            sb1.Append(vbCrLf)
            sb1.Append(vbCrLf)
            
            ' With detail data on, an empty member table prints only the three blank lines,
            ' without the header or rule lines.
            If m_DT_Ticket_Members.Rows.Count > 0 Then
                sb1.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Shp Opr Sty Ctr" & vbCrLf)
                sb1.Append("============================================================================" & vbCrLf)
                For Each rowMember In m_DT_Ticket_Members.Rows
                    name = CStr(rowMember.Item("name"))
                    ' Names are cut to 25 characters and then padded to 25, which keeps later
                    ' columns fixed. Longer member codes, however, push the columns out because
                    ' PadRight does not truncate.
                    If name.Length > 25 Then name = name.Substring(0, 25)
                    ' Option Strict Off lets PadRight be called late-bound on the Object item. The
                    ' Act column shows "Y" when rem_inactive is false.
                    sb1.Append(rowMember.Item("code").PadRight(10) & " " & name.PadRight(25) & " " & _
                        IIf(CBool(rowMember.Item("rem_inactive")), "N", "Y") & "   " & _
                        IIf(CBool(rowMember.Item("show")), "Y", "N") & "   " & _
                        IIf(CBool(rowMember.Item("deliver")), "Y", "N") & "   ")
                    ' Each add/remove pair prints as two characters, "A" and/or "R" with blanks
                    ' for the unset flags, padded to 4. Both set gives "AR  ", and only remove
                    ' gives " R  ".
                    sb1.Append((IIf(CBool(rowMember.Item("add_county")), "A", " ") & IIf(CBool(rowMember.Item("rem_county")), "R", " ")).padright(4))
                    sb1.Append((IIf(CBool(rowMember.Item("add_place")), "A", " ") & IIf(CBool(rowMember.Item("rem_place")), "R", " ")).padright(4))
                    sb1.Append((IIf(CBool(rowMember.Item("add_polygon")), "A", " ") & IIf(CBool(rowMember.Item("rem_polygon")), "R", " ")).padright(4))
                    sb1.Append((IIf(CBool(rowMember.Item("add_street")), "A", " ") & IIf(CBool(rowMember.Item("rem_street")), "R", " ")).padright(4))
                    sb1.Append((IIf(CBool(rowMember.Item("add_operator")), "A", " ") & IIf(CBool(rowMember.Item("rem_operator")), "R", " ")).padright(4))
                    sb1.Append((IIf(CBool(rowMember.Item("add_strategy")), "A", " ") & IIf(CBool(rowMember.Item("rem_strategy")), "R", " ")).padright(4))
                    sb1.Append(IIf(CBool(rowMember.Item("rem_contractor")), "R", " ").padright(4) & vbCrLf)
                Next
                sb1.Append(vbCrLf)
            End If
        End If
        
        If bShowDeliveries Or bShowDetailData Then
            ' The delivery section needs both a ticket number and a revision to be non-empty. A
            ' Nothing or empty delivery table prints nothing at all.
            If (TicketNo.Length > 0) And (TicketRev.Length > 0) Then
                If m_DT_Ticket_Deliveries IsNot Nothing AndAlso m_DT_Ticket_Deliveries.Rows.Count > 0 Then
                    sb1.Append("Member     Name                           Delivered              Seq#  Type SID" & vbCrLf)
                    sb1.Append("===============================================================================" & vbCrLf)
                    For Each rowDelivery In m_DT_Ticket_Deliveries.Rows
                        name = CStr(rowDelivery.Item("name"))
                        ' Names are cut to 30 characters to fit the 30-character Name column under
                        ' the header.
                        If name.Length > 30 Then name = name.Substring(0, 30)
                        sb1.Append(rowDelivery.Item("code").ToString().PadRight(10) + " " + _
                            name.PadRight(30) + " " + _
                            Format(rowDelivery.Item("delivered"), "MM/dd/yyyy hh:mm:ss tt") + " " + _
                            rowDelivery.Item("sequence").ToString().PadRight(5) + " " + _
                            rowDelivery.Item("destination_type").ToString().PadRight(4) + " " & _
                            rowDelivery.Item("sys_id") & vbCrLf)
                    Next
                    sb1.Append(vbCrLf)
                End If
            End If
        End If
        
        'the polygon objects are next
        If bShowDetailData Then
            ' This repeats the ticket-number and revision check, so the polygon, verify and
            ' response tables are also skipped when either value is blank.
            If (TicketNo.Length > 0) And (TicketRev.Length > 0) Then
                If m_DT_Ticket_Polygons IsNot Nothing AndAlso m_DT_Ticket_Polygons.Rows.Count > 0 Then
                    sb1.Append("Grid             Polygon   Show Add" & vbCrLf)
                    sb1.Append("===================================" & vbCrLf)
                    For Each rowPolygon In m_DT_Ticket_Polygons.Rows
                        sb1.Append(CStr(rowPolygon.Item("name")).PadRight(16) + " " + _
                            rowPolygon.Item("polygon").ToString().PadRight(9) + " " & _
                            IIf(CBool(rowPolygon.Item("show")), "Y", "N") & "    " & _
                            IIf(CBool(rowPolygon.Item("add_operator")), "Y", "N") & vbCrLf)
                    Next
                    sb1.Append(vbCrLf)
                End If
                
                'then verifies
                If m_DT_Ticket_Verifies IsNot Nothing AndAlso m_DT_Ticket_Verifies.Rows.Count > 0 Then
                    sb1.Append("Verified Ticket Rev Type Account" & vbCrLf)
                    sb1.Append("==================================================" & vbCrLf)
                    For Each rowVerify In m_DT_Ticket_Verifies.Rows
                        ' The type column is a Boolean here and prints as " Y " or " N ".
                        sb1.Append(Format(rowVerify.Item("verified"), "MM/dd/yyyy hh:mm:ss tt") + " " + _
                            rowVerify.Item("ticket").ToString().PadRight(10) + " " + _
                            rowVerify.Item("revision").ToString().PadRight(3) + " " & _
                            IIf(CBool(rowVerify.Item("type")), " Y ", " N ") & " " & _
                            rowVerify.Item("account") & vbCrLf)
                    Next
                    sb1.Append(vbCrLf)
                End If
                
                If m_DT_Ticket_Responses IsNot Nothing AndAlso m_DT_Ticket_Responses.Rows.Count > 0 Then
                    sb1.Append("Member        Resp  Rev  Responded               Response By            SysID")
                    sb1.Append(vbCrLf)
                    sb1.Append("=============================================================================")
                    sb1.Append(vbCrLf)
                    For Each rowResponse In m_DT_Ticket_Responses.Rows
                        readback = CStr(rowResponse.Item("response"))
                        sb1.Append(CStr(rowResponse.Item("code")).PadRight(14))
                        sb1.Append(readback.PadRight(6))
                        ' A null revision is replaced by five spaces, so the Responded column
                        ' stays aligned with the header.
                        If Not IsDBNull(rowResponse.Item("revision")) Then sb1.Append(String.Format("{0,-5:G}", rowResponse.Item("revision"))) Else sb1.Append("     ") 'extra 5 spaces for rev that's usually missing
                        sb1.Append(CDate(rowResponse.Item("responded")).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sb1.Append("  ")
                        ' Twenty-five spaces match the 22-character padded response_by value plus
                        ' its three-space gap, which keeps the SysID column aligned.
                        If Not IsDBNull(rowResponse.Item("response_by")) Then
                            sb1.Append(String.Format("{0,-22:G}", rowResponse.Item("response_by")))
                            sb1.Append("   ")
                        Else
                            sb1.Append("                         ")
                        End If
                        sb1.Append(CStr(rowResponse.Item("sys_id")))
                        sb1.Append(vbCrLf)
                    Next
                    sb1.Append(vbCrLf)
                    
                    sb1.Append("              Response   Description")
                    sb1.Append(vbCrLf)
                    sb1.Append("              ===============================================================")
                    sb1.Append(vbCrLf)
                    ' After the responses, a legend lists the abbreviation and description of each
                    ' response type marked as allowed in theAppData. It is printed only when at
                    ' least one response row exists.
                    For Each respType In theAppData.m_RESPONSE_TYPES
                        If (respType.m_bAllowed) Then
                            sb1.AppendFormat("              {0,-10:G} {1}{2}", respType.m_szAbbrev, respType.m_szDescription, vbCrLf)
                        End If
                    Next
                    
                    sb1.Append(vbCrLf)
                    sb1.Append(vbCrLf)
                End If
            End If
        End If

        Return sb1.ToString()
    End Function

    ''' <summary>
    ''' Wraps s to the given width via HelperFunc.WordWrap, then removes leading spaces from each
    ''' wrapped line and inserts indent after every line break. For example, "AAA" CRLF " BBB" with
    ''' indent "X: " becomes "AAA" CRLF "X: BBB". An empty indent leaves the line breaks unchanged.
    ''' </summary>
    Public Function DOWRAP(s As String, width As Integer, indent As String) As String
        ' Trim also strips leading and trailing CR and LF characters, so the wrapped text never
        ' starts with a line break.
        Dim result As String = HelperFunc.WordWrap(width, s).Trim()
        If result.EndsWith(vbCrLf) Then result = result.Substring(0, result.Length - 2)
        ' The replacement is repeated until no line starts with a space, so a line that began with
        ' two spaces loses both. A search result of 0 cannot occur because the text was trimmed
        ' first.
        While result.IndexOf(vbCrLf + " ") > 0
            result = result.Replace(vbCrLf + " ", vbCrLf)
        End While
        ' The final Trim removes any trailing whitespace left by the indent after a last line
        ' break.
        If indent <> "" Then result = result.Replace(vbCrLf, vbCrLf + indent).Trim()
        Return result
    End Function

    ''' <summary>
    ''' Returns the same fixed message for every call, without reading any of the ticket tables or
    ''' the flags.
    ''' </summary>
    Private Function GetFormattedTicket_GENERIC(ByRef theAppData As AppData, ByVal bShowDetailData As Boolean, ByVal bShowDeliveries As Boolean) As String
        Return "TICKET FORMATTER NOT IMPLEMENTED (GENERIC)"
    End Function
	
End Class
