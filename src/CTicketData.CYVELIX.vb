' Builds a fixed-width, plain-text rendering of one ticket from the class's ticket DataTables. The
' first row of m_DT_Ticket supplies the header, caller, location, work and date fields.
' m_DT_Ticket_Polygons, m_DT_Ticket_Members, m_DT_Ticket_Deliveries and m_DT_Ticket_Responses
' supply the list sections. GetFormattedTicket_CYVELIX appends lines to one StringBuilder in a
' fixed order and returns its text; free-text fields pass through HelperFunc.WordWrap, and each
' wrapped line gets a continuation prefix so it aligns under the values. The two Boolean
' parameters add optional trailing sections, and the ticket table must already hold a row before
' the call.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text

Partial Public Class CTicketData


#Region " Class Data Member Variables "

#End Region

#Region " Dataset Access Helper Functions "

    ''' <summary>
    ''' Returns the ticket as CRLF-separated text. bShowDetailData adds comments, the member flag
    ''' table, the grid table and the responses table. Either flag adds the delivery table and the
    ''' two blank lines before the optional sections.
    ''' </summary>
    Private Function GetFormattedTicket_CYVELIX(ByRef theAppData As AppData, ByVal bShowDetailData As Boolean, ByVal bShowDeliveries As Boolean) As String

        ' Format:  MBRCDE 00001 JULIEa 11/12/97 17:14:59 1820428-000 NEW      GRID      MAP  
        ' ################################################################################
        ' Ticket  : 11000001       Date: 09/27/2011 04:29 PM Oper:          Chan: TFAX   Rev: 000
        ' Old Tkt : 11000019       Date: 09/22/2011 09:39 AM Oper:          Chan: WEB
        ' Firm    :                            Caller:
        ' Address :
        ' City,St :                             Zip   :
        ' Phone   :                             Ext   :          Fax:
        ' Call Bk : 09/27/2011 03:00 PM                        Done For:
        ' SiteCnt :                             Phone :
        '         
        ' County  : CONTRA COSTA
        ' Place   : PINOLE                     Cross  :
        ' 
        ' Grids   : 2323 2822 2823 2914 2915 2923 3022 3023 3122 3123 3124 3014 2021 2113 2314 
        ' Locat   :                             *** JOINT MEET ***
        '         : SEE REMARKS, CONTACT SITE FOR LOCATION
        ' Type    : INSTALL NEW
        ' Extent  :
        '         :
        '         : 
        ' Digstart: 09/27/2011        Time: 15:00:00    Expires: 10/04/2011       Priority: Standard 
        ' Remarks : !POB!
        ' CRXUSE USE CALL BACK FIELD FOR VCOF POINT TO CHECK ADDRESS 09/26/11
        '         : 
        '________________________________________________________________________________________________________
        ' Members :
        '
        '
        ' Member     Name    Act Show Dlv Cty Plc Grd Opr Sty Ctr 
        '________________________________________________________________________________________________________
        ' Member     Name                   Delivered             Seq#  Type SID
        '
        ' Grid             Polygon  Show  Add
        ' 2021                  56     Y    Y 
        ' 2113                  84     Y    Y 
        ' 2314                 271     Y    Y 
        ' 2323                 300     Y    Y 
        ' 2822                 132     Y    Y 
        ' 2823                 368     Y    Y 
        ' 2824                  45     Y    Y 
        ' 2914                 185     Y    Y 
        ' 2915                 187     Y    Y 
        ' 2923                 310     Y    Y 
        ' 3014                 275     Y    Y 
        ' 3022                  70     Y    Y 
        ' 3023                   5     Y    Y 
        ' 3122                 285     Y    Y 
        ' 3123                 518     Y    Y 
        ' 3124                 516     Y    Y 
        ' 
        ' Member        Response   Responded                Scheduled 
        '
        ' 

        Dim bShowData As Boolean
        ' Set once from the polygon table's columns; when false, every grid counts as shown, both
        ' on the Grids line and in the detail grid table.
        Dim bHaveShowColumn As Boolean
        ' 4096 is only the starting capacity; the builder grows as sections are appended.
        Dim sText As StringBuilder = New StringBuilder(4096)

        ' Every ticket-level value comes from row 0 alone, so the ticket table needs at least one
        ' row; any further rows are ignored.
        With m_DT_Ticket.Rows(0)
            ' The columns are copied into locals up front, so the layout code below only positions
            ' and formats values.
            Dim ticket As String = .Item("ticket")
            Dim revision As String = .Item("revision")
            Dim dtCompleted As DateTime = CDate(.Item("completed"))
            Dim header As String = .Item("header")
            Dim priority As String = .Item("priority")
            Dim meet As Boolean = CBool(.Item("meet"))
            Dim category As String = .Item("category")
            ' The "lookup" value fills the sixth slot of the header line.
            Dim lat_long As String = .Item("lookup")
            Dim tkt_type As String = .Item("type")
            Dim dtWork_Date As DateTime = CDate(.Item("work_date"))
            Dim dtStarted As DateTime = CDate(.Item("started"))
            Dim dtExpires As DateTime = CDate(.Item("expires"))
            Dim operator_name As String = .Item("account")
            Dim channel As String = .Item("channel")
            Dim original_ticket As String = .Item("original_ticket")
            Dim orig_operator As String = .Item("original_account")
            Dim orig_channel As String = .Item("original_channel")
            Dim dtOriginal As DateTime = CDate(.Item("original_date"))
            Dim county As String = .Item("county")
            Dim place As String = .Item("place")
            Dim subdivision As String = .Item("subdivision")
            Dim work_type As String = .Item("work_type")
            Dim extent As String = .Item("extent")
            Dim done_for As String = .Item("done_for")
            Dim firm As String = .Item("name")
            Dim caller As String = .Item("caller")
            Dim address1 As String = .Item("address1")
            Dim address2 As String = .Item("address2")
            Dim city As String = .Item("city")
            Dim state As String = .Item("cstate")
            Dim zipcode As String = .Item("zip")
            Dim phone As String = .Item("phone")
            Dim phone_ext As String = .Item("phone_ext")
            Dim fax As String = .Item("fax")
            Dim site_contact As String = .Item("contact")
            Dim contact_phone As String = .Item("contact_phone")
            Dim contact_phone_ext As String = .Item("contact_phone_ext")
            ' The "best_time" column is what appears on the Call Bk line.
            Dim callback_phone As String = .Item("best_time")
            Dim email As String = .Item("email")

            ' Defaults to empty, so a null remarks column still yields a "Remarks : " line holding
            ' only its label.
            Dim remarks As String = String.Empty
            If Not IsDBNull(.Item("remarks")) Then
                remarks = .Item("remarks")
            End If

            ' Does the polygon table have the "show" column?
            bHaveShowColumn = HELPER_HaveColumn(m_DT_Ticket_Polygons, "show")

            Dim sTemp As String
            Dim r As Integer
            Dim drCurr As DataRow
            Dim dtNow As DateTime

            Dim sName As String
            Dim sFormat As String
            Dim nPrintSize As Integer
            Dim nDataPos As Integer
            Dim nLastSpace As Integer
            Dim nStartPos As Integer


            ' The leading literal text is the same for every ticket; the placeholders take the
            ' completed timestamp, then ticket-revision (ticket 11000019, revision 000 gives
            ' "11000019-000"), type, priority, lookup and category, separated by single spaces.
            sFormat = "MBRCDE 00001 JULIEa {0} {1}-{2} {3} {4} {5} {6}"

            ' 09/22/11 10:35:42 11000019-000 RESIDENTIAL      1TIME SERVICE OPEN/CLOSE
            sTemp = String.Format(sFormat, _
             dtCompleted.ToString("MM/dd/yy HH:mm:ss"), _
             ticket, _
             revision, _
             tkt_type, _
             priority, _
             lat_long, _
             category)

            ' The header is followed by two line breaks, which leave one blank line before the
            ' Ticket line.
            sText.Append(sTemp)
            sText.Append(vbCrLf)
            sText.Append(vbCrLf)
            'Ticket  : 11000022       Date: 09/22/2011 10:38 AM Oper:          Chan: WEB    Rev: 000  
            sText.AppendFormat("Ticket  : {0,-10:G} Date: {1} Oper: {2} Chan: {3} Rev: {4}", _
             ticket, _
             dtCompleted.ToString("MM/dd/yy hh:mm tt"), _
             operator_name, _
             channel, _
             revision)
            ' {0,-10:G} left-aligns the ticket in 10 characters, so a shorter number is
            ' space-padded and a longer one pushes the rest of the line right. The date here uses
            ' a 12-hour clock with AM/PM, while the header line uses a 24-hour clock.
            sText.Append(vbCrLf)

            'Old Tkt : 11000019       Date: 09/22/2011 09:39 AM Oper:          Chan: WEB    
            sText.AppendFormat("Old Tkt : {0} Date: {1} Oper: {2} Chan: {3}", _
             original_ticket, _
             dtOriginal.ToString("MM/dd/yy hh:mm tt"), _
             orig_operator, _
             orig_channel)
            ' No widths are set on this line, so its columns shift with the length of
            ' original_ticket.
            sText.Append(vbCrLf)

            'Firm    :                            Caller:
            sText.AppendFormat("Firm    : {0,-32:G} Caller: {1}", firm, caller)
            ' Firm is padded to 32 characters, so Caller starts at the same column for any firm
            ' name up to that length.
            sText.Append(vbCrLf)

            'Address :
            sText.AppendFormat("Address : {0}", address1)
            sText.Append(vbCrLf)

            'CoAddr2 : 
            sText.AppendFormat("CoAddr2 : {0}", address2)
            sText.Append(vbCrLf)

            'City,St :                             Zip   :
            sText.AppendFormat("City,St : {0,-32:G} Zip   : {1}", String.Format("{0}, {1}", city, state), HELPER_FormatZip(zipcode))
            ' City and state are joined as "city, state" before padding, so with both empty the
            ' field still holds ", ". The zip passes through HELPER_FormatZip.
            sText.Append(vbCrLf)

            'Phone   :                             Ext   :          Fax:
            sText.AppendFormat("Phone   : {0,-32:G} Ext   : {1,-8:G} Fax: {2}", HELPER_FormatPhone(phone), phone_ext, HELPER_FormatPhone(fax))
            ' Phone and fax both go through HELPER_FormatPhone; the extension is padded to 8
            ' characters, so Fax lines up for extensions up to that length.
            sText.Append(vbCrLf)

            'Call Bk : 09/27/2011 03:00 PM                        Done For:
            sText.AppendFormat("Call Bk : {0,-29:G} Done For : {1}", callback_phone, done_for)
            ' This field is 29 wide rather than the 32 used on neighbouring lines, and its label
            ' reads "Done For :".
            sText.Append(vbCrLf)

            'SiteCnt :                             Phone :
            sText.AppendFormat("SiteCnt : {0,-32:G} Phone : {1,-13:G}", site_contact, HELPER_FormatPhone(contact_phone))
            ' The " Ext:" suffix appears only when there is an extension; otherwise the line ends
            ' after the phone padded to 13 characters, trailing spaces included.
            If contact_phone_ext.Length > 0 Then
                sText.AppendFormat(" Ext: {0}", contact_phone_ext)
            End If
            sText.Append(vbCrLf)

            ' The Email line appears only when the address has a non-blank character, and the
            ' untrimmed value is printed.
            If (email.Trim.Length > 0) Then
                sText.AppendFormat("Email   : {0}", email)
                sText.Append(vbCrLf)
            End If
            ' 09/22/11 do we show a blank line?
            ' 10/05/11, yes always show blank line
            '         : 
            sText.Append("        :")
            ' A label-less "        :" line acts as a separator and is always printed, whatever
            ' the fields above hold.
            sText.Append(vbCrLf)

            ' County  : CONTRA COSTA
            sText.AppendFormat("County  : {0}", county)
            sText.Append(vbCrLf)

            ' address range is stored in the  m_DT_Ticket datatable
            sTemp = String.Format("{0} {1}", GetTicketAddressRange, GetTicketStreet).Trim
            ' get tbl_TICKET_ADDRESSES common street name
            sText.AppendFormat("Address : {0,-42:G}  Subdivsn: {1}", sTemp, subdivision)
            ' The range and street are joined with a space and then trimmed, so a missing range
            ' leaves no leading space; the result is padded to 42 before Subdivsn.
            sText.Append(vbCrLf)

            ' Place   : PINOLE                     Cross  :
            sText.AppendFormat("Place   : {0,-30:G} Cross  : {1}", place, GetTicketCross1)
            ' Place is padded to 30 characters; the cross street comes from GetTicketCross1.
            sText.Append(vbCrLf)

            ' add a blank line
            ' 
            sText.Append("        :")
            sText.Append(vbCrLf)

            ' Grids   : 2019 2020 2119 2120 2220
            sText.Append("Grids   : ")
            r = 1
            ' nLastSpace counts the names on the current Grids line. When it reaches four, a new "
            ' : " line begins, so grids print four per line: six shown grids give four on the
            ' Grids line and two on one continuation line.
            nLastSpace = 0
            ' Grids appear in the row order of m_DT_Ticket_Polygons; nothing here sorts them.
            For Each drCurr In m_DT_Ticket_Polygons.Rows
                If bHaveShowColumn Then
                    ' Rows whose show value is false are skipped entirely and do not count toward
                    ' the four per line.
                    bShowData = CBool(drCurr.Item("show"))
                Else
                    bShowData = True
                End If

                ' if we show the data we need to track 
                ' the lastspace after the name was inserted 
                ' into the output string. This allows us to know
                ' after wrapping us at what point in the string
                ' we should insert our carriage returns
                If bShowData Then


                    ' The wrap is checked before a name is appended, so no empty continuation line
                    ' follows the last name.
                    If nLastSpace = 4 Then
                        sText.Append(vbCrLf)
                        sText.Append("        : ")
                        nLastSpace = 0

                    End If

                    sName = CStr(drCurr.Item("name"))
                    ' Each name takes at least 13 characters: it is padded to 12 and followed by a
                    ' space. A longer name is not cut and pushes the rest of the line right.
                    sText.AppendFormat("{0,-12:G}", sName)
                    sText.Append(" ")

                    ' we insert the data here
                    nLastSpace = nLastSpace + 1

                End If
            Next
            ' Ends the grid list; with no shown grids the line is just "Grids   : ".
            sText.Append(vbCrLf)


            ' add a blank line
            '   
            sText.Append("        :")
            '09/01/11
            'return joint meet to the CYVELIX output

            sText.Append(vbCrLf)

            ' Locat   :                             *** JOINT MEET ***
            If (meet) Then
                ' For a joint meet, the Locat line carries only the banner, and the location moves
                ' to a continuation line below it, printed only when the location is non-empty.
                sText.Append("Locat   :                      *** JOINT MEET ***")
                sText.Append(vbCrLf)

                sTemp = GetTicketLocation()
                If sTemp.Length > 0 Then
                    sTemp = String.Format("        : {0}", GetTicketLocation)
                    ' The whole prefixed line is wrapped at 70, and the continuation prefix is
                    ' inserted after each break afterwards, so the prefix is not counted in that
                    ' width.
                    sTemp = HelperFunc.WordWrap(70, sTemp)
                    If sTemp.IndexOf(vbCrLf) > 0 Then
                        sTemp = sTemp.Replace(vbCrLf, vbCrLf & "        : ")
                    End If
                    sText.Append(sTemp)
                    sText.Append(vbCrLf)
                End If

            Else
                ' Locat   : 
                sTemp = String.Format("Locat   : {0}", GetTicketLocation)
                ' Without a meet, the label and location share the first line, and the line is
                ' printed even when the location is empty.
                sTemp = HelperFunc.WordWrap(70, sTemp)
                If sTemp.IndexOf(vbCrLf) > 0 Then
                    sTemp = sTemp.Replace(vbCrLf, vbCrLf & "        : ")
                End If
                sText.Append(sTemp)
                sText.Append(vbCrLf)
            End If


            '        : 
            sText.Append("        :")
            sText.Append(vbCrLf)


            ' Type    : MARK OUT INSTALL SPRINKLER W/ BELL BOX WIRE,CABLE/NEW BUSINESS
            sText.AppendFormat("Type    : {0}", work_type)
            sText.Append(vbCrLf)

            ' Extent  : INSTALL TRENCH AND BORE PIPE
            sTemp = ""
            sTemp = extent
            ' CR+LF pairs and lone CRs are deleted, which joins those lines, and only bare LFs
            ' become line breaks. For example, text broken with CR+LF runs together, while text
            ' broken with a single LF keeps its break and gets the continuation prefix.
            sTemp = sTemp.Replace(vbCrLf, "").Replace(vbCr, "")
            sTemp = sTemp.Replace(vbLf, vbCrLf)
            sTemp = String.Format("Extent  : {0}", sTemp)
            ' Extent and Remarks wrap at 71, one wider than the location.
            sTemp = HelperFunc.WordWrap(71, sTemp)
            If sTemp.IndexOf(vbCrLf) > 0 Then
                sTemp = sTemp.Replace(vbCrLf, vbCrLf & "        : ")
            End If
            sText.Append(sTemp)

            ' Ends the Extent block, which has no trailing break of its own after the prefix
            ' replacement.
            sText.Append(vbCrLf)
            'Digstart: 04/14/2009        Time: 07:00:00    Expires: 04/21/2009       Priority: Routine  
            sText.AppendFormat("Digstart: {0,-9:G} Time: {1}       Expires: {2,-9:G} Time: {3}", _
             dtWork_Date.ToString("MM/dd/yy"), _
             dtWork_Date.ToString("HH:mm"), _
             dtExpires.ToString("MM/dd/yy"), _
             dtExpires.ToString("HH:mm"))
            ' Both dates print as two-digit-year dates with 24-hour times, and the second "Time"
            ' label belongs to the expiry.
            sText.Append(vbCrLf)

            ' Remarks : 
            sTemp = ""
            sTemp = remarks
            ' Same line-break normalisation as Extent: CR+LF pairs and lone CRs are removed, and
            ' bare LFs become wrapped line breaks.
            sTemp = sTemp.Replace(vbCrLf, "").Replace(vbCr, "")
            sTemp = sTemp.Replace(vbLf, vbCrLf)
            sTemp = String.Format("Remarks : {0}", sTemp)
            sTemp = HelperFunc.WordWrap(71, sTemp)
            If sTemp.IndexOf(vbCrLf) > 0 Then
                sTemp = sTemp.Replace(vbCrLf, vbCrLf & "        : ")
            End If
            sText.Append(sTemp)
            sText.Append(vbCrLf)

            If (IsDBNull(.Item("expires")) = False) Then
                dtExpires = CDate(.Item("expires"))
                ' The expiry note prints only when the expiry year is no earlier than last year on
                ' the local clock; run in year Y, a Y-1 expiry prints but a Y-2 expiry does not.
                If dtExpires.Year >= Now.Year - 1 Then
                    ' the VC expiration date
                    sText.AppendFormat("        : TICKET EXPIRES AFTER {0}", dtExpires.ToString("MM/dd/yy"))
                    sText.Append(vbCrLf)
                End If
            End If

            ' add a blank line
            '  
            sText.Append(vbCrLf)


            ' The member list wraps at 72, and each continuation line repeats the "Members : "
            ' label instead of the blank continuation prefix used elsewhere.
            sTemp = String.Format("Members : {0}", GetTicketMemberList(True))
            sTemp = HelperFunc.WordWrap(72, sTemp)
            If sTemp.IndexOf(vbCrLf) > 0 Then
                sTemp = sTemp.Replace(vbCrLf, vbCrLf & "Members : ")
            End If
            sText.Append(sTemp)
            sText.Append(vbCrLf)


            ' The two blank lines appear only when at least one optional section may follow.
            If (bShowDetailData Or bShowDeliveries) Then

                ' add a blank link
                '  
                ' add another blank line
                '       
                sText.Append(vbCrLf)
                sText.Append(vbCrLf)
            End If


            If bShowDetailData Then
                sTemp = ""
                ' Null comments become empty, so a bare "Comments: " line still prints in detail
                ' mode.
                If IsDBNull(m_DT_Ticket.Rows(0).Item("comments")) = False Then
                    sTemp = m_DT_Ticket.Rows(0).Item("comments")
                End If
                ' Text of 60 characters or fewer is not wrapped, but any line breaks it already
                ' holds still get the continuation prefix.
                If sTemp.Length > 60 Then
                    sTemp = HelperFunc.WordWrap(60, sTemp)
                End If
                sText.AppendFormat("Comments: {0}", sTemp.Replace(vbCrLf, vbCrLf & "        : "))
                sText.Append(vbCrLf)

                ' blank line
                sText.Append(vbCrLf)

                ' show unreleased hes
                ' Member     Name                      Act Shw Dlv Cty Plc Grd Opr Sty Ctr
                If m_DT_Ticket_Members.Rows.Count > 0 Then
                    ' The heading and separator print only when member rows exist; with none, the
                    ' whole member section and its trailing blank lines are left out.
                    sText.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Opr Sty Ctr")
                    sText.Append(vbCrLf)
                    sText.Append("========================================================================")
                    sText.Append(vbCrLf)

                    For Each drCurr In m_DT_Ticket_Members.Rows
                        sName = CStr(drCurr.Item("name"))
                        ' Names are cut to 25 characters and then padded to 25, so the flag
                        ' columns stay aligned; the code is padded to 10 but not cut.
                        If sName.Length > 25 Then
                            sName = sName.Substring(0, 25)
                        End If

                        sText.Append(CStr(drCurr.Item("code")).PadRight(10))
                        sText.Append(" ")
                        sText.Append(sName.PadRight(25))
                        sText.Append(" ")
                        ' The Act column is inverted: "Y" when rem_inactive is false. Show and Dlv
                        ' print their flags directly.
                        sText.Append(IIf(CBool(drCurr.Item("rem_inactive")), "N", "Y"))
                        sText.Append("   ")
                        sText.Append(IIf(CBool(drCurr.Item("show")), "Y", "N"))
                        sText.Append("   ")
                        sText.Append(IIf(CBool(drCurr.Item("deliver")), "Y", "N"))
                        sText.Append("   ")
                        ' Each add/remove pair fills two characters, "A" and then "R", so a member
                        ' with both flags shows "AR" and one with neither shows two spaces. Ctr
                        ' has only the remove flag.
                        sText.Append(IIf(CBool(drCurr.Item("add_county")), "A", " "))
                        sText.Append(IIf(CBool(drCurr.Item("rem_county")), "R", " "))
                        sText.Append("  ")
                        sText.Append(IIf(CBool(drCurr.Item("add_place")), "A", " "))
                        sText.Append(IIf(CBool(drCurr.Item("rem_place")), "R", " "))
                        sText.Append("  ")
                        sText.Append(IIf(CBool(drCurr.Item("add_polygon")), "A", " "))
                        sText.Append(IIf(CBool(drCurr.Item("rem_polygon")), "R", " "))
                        sText.Append("  ")
                        sText.Append(IIf(CBool(drCurr.Item("add_operator")), "A", " "))
                        sText.Append(IIf(CBool(drCurr.Item("rem_operator")), "R", " "))
                        sText.Append("  ")
                        sText.Append(IIf(CBool(drCurr.Item("add_strategy")), "A", " "))
                        sText.Append(IIf(CBool(drCurr.Item("rem_strategy")), "R", " "))
                        sText.Append("  ")
                        sText.Append(IIf(CBool(drCurr.Item("rem_contractor")), "R", " "))
                        sText.Append("   ")
                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)

                    sText.Append(vbCrLf)
                End If

                ' end bShowDetailData
            End If


            ' m_DT_Ticket_Deliveries
            ' Member     Name                           Delivered             Seq#  Type SID
            If bShowDeliveries Or bShowDetailData Then
                ' The delivery table needs both a non-Nothing table and at least one row;
                ' otherwise nothing, not even the heading, is printed.
                If Not (m_DT_Ticket_Deliveries Is Nothing) AndAlso (m_DT_Ticket_Deliveries.Rows.Count > 0) Then
                    sText.Append("Member     Name                           Delivered              Seq#  Type SID")
                    sText.Append(vbCrLf)
                    sText.Append("===============================================================================")
                    sText.Append(vbCrLf)

                    For Each drCurr In m_DT_Ticket_Deliveries.Rows
                        sName = CStr(drCurr.Item("name"))
                        ' Names are cut to 30 characters and padded to 30, which is wider than the
                        ' 25 used in the member table.
                        If sName.Length > 30 Then
                            sName = sName.Substring(0, 30)
                        End If

                        sText.Append(CStr(drCurr.Item("code")).PadRight(10))
                        sText.Append(" ")
                        sText.Append(sName.PadRight(30))
                        sText.Append(" ")

                        '11/16/2006 09:58:47 AM
                        dtNow = CDate(drCurr.Item("delivered"))
                        ' Delivery times use a four-digit year with seconds and AM/PM, unlike the
                        ' two-digit dates in the ticket body.
                        sText.Append(dtNow.ToString("MM/dd/yyyy hh:mm:ss tt"))

                        sText.Append(" ")
                        ' The sequence is padded to 5 and the destination type to 4, and two
                        ' spaces precede the SID.
                        sText.Append(CStr(drCurr.Item("sequence")).PadRight(5))
                        sText.Append(" ")
                        sText.Append(CStr(drCurr.Item("destination_type")).PadRight(4))
                        sText.Append("  ")
                        sText.Append(CStr(drCurr.Item("sys_id")))
                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)
                End If

            End If

            ' Unlike the Grids line, this table lists every polygon row, hidden ones included, and
            ' marks each in the Show column.
            If bShowDetailData Then
                ' m_DT_Ticket_Polygons
                ' Grid             Polygon  Show  Add
                ' 2021                  56     Y    Y 
                ' 2113                  84     Y    Y 
                If (m_DT_Ticket_Polygons IsNot Nothing) AndAlso (m_DT_Ticket_Polygons.Rows.Count > 0) Then
                    sText.Append("Grid             Polygon  Show  Add")
                    sText.Append(vbCrLf)
                    sText.Append("===================================")
                    sText.Append(vbCrLf)

                    For Each drCurr In m_DT_Ticket_Polygons.Rows
                        sText.Append(CStr(drCurr.Item("name")).PadRight(16))
                        sText.Append(" ")
                        ' The polygon value is converted to an integer before padding to 9, so it
                        ' prints without any formatting from the column type.
                        sText.Append(CInt(drCurr.Item("polygon")).ToString.PadRight(9))
                        sText.Append(" ")
                        ' Without a show column, every row reads "Y", matching how the Grids line
                        ' treats such tables.
                        sText.Append(IIf(Not bHaveShowColumn OrElse CBool(drCurr.Item("show")), "Y", "N"))
                        sText.Append("    ")
                        ' The Add column reflects the add_operator flag of each polygon row.
                        sText.Append(IIf(CBool(drCurr.Item("add_operator")) = True, "Y", "N"))
                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)
                End If

                ' m_DT_Ticket_Responses
                ' Member        Response   Responded                Scheduled              SysID

                If (m_DT_Ticket_Responses IsNot Nothing) AndAlso (m_DT_Ticket_Responses.Rows.Count > 0) Then
                    ' The responses heading prints only when the table exists and has rows.
                    sText.Append("Member        Response   Responded               Scheduled              SysID")
                    sText.Append(vbCrLf)
                    sText.Append("=============================================================================")
                    sText.Append(vbCrLf)

                    For Each drCurr In m_DT_Ticket_Responses.Rows
                        ' The code is padded to 14 and the response to 11 with no separator, so a
                        ' response longer than 11 characters runs into the timestamp.
                        sText.Append(CStr(drCurr.Item("code")).PadRight(14))
                        sText.Append(CStr(drCurr.Item("response")).PadRight(11))
                        dtNow = CDate(drCurr.Item("responded"))
                        sText.Append(dtNow.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sText.Append("  ")
                        ' A timestamp in this format is 22 characters, plus three trailing spaces,
                        ' which makes 25. The 25 spaces in the null branch therefore keep SysID in
                        ' the same column whether or not a scheduled time exists.
                        If (IsDBNull(drCurr.Item("scheduled")) = False) Then
                            dtNow = CDate(drCurr.Item("scheduled"))
                            sText.Append(dtNow.ToString("MM/dd/yyyy hh:mm:ss tt"))
                            sText.Append("   ")
                        Else
                            sText.Append("                         ")
                        End If
                        sText.Append(CStr(drCurr.Item("sys_id")))
                        sText.Append(vbCrLf)
                    Next
                    sText.Append(vbCrLf)
                End If
            End If


        End With
        ' Each section ends with its own CRLF, so the returned text ends with a line break.
        Return sText.ToString

    End Function

#End Region

End Class 'CTicketData
