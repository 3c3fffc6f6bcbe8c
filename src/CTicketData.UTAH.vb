' Builds a fixed-layout plain-text report of one Utah ticket from the class's ticket, polygon,
' member, contact, delivery, verify and response tables. It first copies every field of the single
' ticket row into locals, normalising flags to Y/N and building derived strings such as the
' address range. It then appends the sections in a fixed order to one StringBuilder. The three
' Boolean arguments and the tab-visibility flags on AppData decide which optional tables are added
' at the end. Option Strict Off is needed because the code assigns DataRow Objects straight to
' typed locals and calls PadRight on late-bound values such as DR("code") and IIf results.
Option Strict Off
Option Explicit On

Imports System.Web
Imports System.Text

Partial Public Class CTicketData 

#Region "GetFormattedTicket"

    '--------------------------------------------------------------------------------------------
    '	GetFormattedTicket
    '--------------------------------------------------------------------------------------------
    Private Function GetFormattedTicket_UTAH(ByRef theAppData As AppData, ByVal bShowDetailData As Boolean, ByVal bShowDeliveries As Boolean, ByVal bShowMemberContacts As Boolean) As String

#Region "Notes"

        'This is a first pass cut and paste of VB6 routines.  It is code only for completeness.
        'It should be reviewed as you are building.

#End Region

#Region "Variables"


#Region "app work variables"

        ' Single output buffer; every section below appends to it in order and its text is the
        ' return value. 4096 is only the starting capacity and it grows as needed.
        Dim theSB As New StringBuilder(4096)
        ' Only the first row of m_DT_Ticket is read, so the table must hold at least one row or
        ' Rows(0) throws.
        Dim DR_TICKET As DataRow

        Dim DT_Date_Completed As Date
        Dim DT_Date_Work_Start As Date
        Dim DT_Date_Meet As Date

        Dim DT_Date_Legal As Date
        Dim DT_Date_Expires As Date
        Dim DT_Date_Replace_By As Date
        ' Assigned only when the ticket row names a non-blank original ticket.
        Dim DT_Date_Original As Date

        ' iIdx1 holds the position of '@' in the street and cross-street fields, and iIdx3 counts
        ' grid names written on the current output line.
        Dim iIdx1 As Integer
        Dim iIdx2 As Integer
        Dim iIdx3 As Integer
#End Region

#Region "ticket data variables"

        'tkt level
        Dim szTicket As String
        Dim szTicketRevision As String
        Dim szTicketPriority As String
        Dim szTicketType As String
        Dim szTicketLookup As String
        Dim szTicketHeader As String
        Dim bTicket_Meet As Boolean
        Dim szTicketUOB As String
        Dim szTicketOperatorAcct As String
        Dim szTicketChannelName As String
        Dim szTicketReferenceField As String
        Dim szOriginalTicketNumber As String
        Dim szOriginalOperatorAcct As String


        'tkt detail
        Dim szTicketStreet As String


        Dim th_Operator As String
        Dim th_CompanyPhone As String

        Dim th_CallerName As String
        Dim th_CallerPhone As String
        Dim th_CallerPhoneExt As String
        Dim th_CallerType As String
        Dim th_ContactName As String
        Dim th_ContactPhone As String
        Dim th_ContactPhoneExt As String
        Dim th_ContactFax As String
        Dim th_ContactEmail As String

        Dim th_WorkDateMeet As String
        Dim th_TakenSource As String

        Dim DR As DataRow
        Dim DR_VERIFY As DataRow
        Dim DR_RESP As DataRow
        Dim DR_DELV As DataRow

        'detail data

        '2005-05-02  New Code
        Dim th_WorkType As String
        Dim th_DoneFor As String

        Dim th_Street As String
        Dim th_From As String
        Dim th_To As String
        Dim th_Cross1 As String
        Dim th_Cross2 As String
        Dim th_State As String
        Dim th_County As String
        Dim th_Place As String
        Dim th_SideOfStreet As String
        Dim th_SideOfLot As String
        Dim th_Subdivision As String
        Dim th_Lot As String
        Dim th_ServiceSide As String
        Dim th_Latitude As String
        Dim th_Longitude As String


        Dim th_Boring As String
        Dim th_Explosives As String
        Dim th_Emergency As String
        Dim th_DigInRoad As String


        Dim th_Address1 As String
        Dim th_City As String
        Dim th_State2 As String
        Dim th_Zip As String

        'New Code
        Dim th_Remarks As String
        Dim th_Comments As String

        Dim th_Location As String

#End Region

#End Region

#Region "ticket data"
        'New code here for 2005-04-13
        DR_TICKET = m_DT_Ticket.Rows(0)
        ' These plain assignments convert Object to Date, String or Boolean implicitly, so these
        ' columns must not hold DBNull. Only remarks, comments, location and original_ticket are
        ' checked for null before use.
        DT_Date_Completed = DR_TICKET("completed")
        DT_Date_Work_Start = DR_TICKET("started")

        'tkt lookup
        'tkt level
        szTicket = DR_TICKET("ticket")
        szTicketRevision = DR_TICKET("revision")
        szTicketPriority = DR_TICKET("priority")
        szTicketType = DR_TICKET("type")
        szTicketLookup = DR_TICKET("lookup")
        szTicketHeader = DR_TICKET("header")
        bTicket_Meet = DR_TICKET("meet")
        ' Upper-cased so the Ug/Oh/Both line shows the stored value in capitals whatever its case.
        szTicketUOB = CStr(DR_TICKET("uob")).ToUpper
        szTicketOperatorAcct = DR_TICKET("account")
        szTicketChannelName = DR_TICKET("channel")
        szTicketReferenceField = DR_TICKET("reference")
        ' Empty defaults keep the Old Tkt line blank when the ticket has no original.
        szOriginalTicketNumber = ""
        szOriginalOperatorAcct = ""


        'tkt detail
        DT_Date_Meet = DR_TICKET("work_date")
        DT_Date_Expires = DR_TICKET("expires")
        DT_Date_Replace_By = DR_TICKET("replace_by_date")
        DT_Date_Legal = DR_TICKET("legal_date")

        th_Operator = DR_TICKET("name")
        th_CompanyPhone = DR_TICKET("phone")

        th_CallerName = DR_TICKET("caller")
        th_CallerType = DR_TICKET("caller_type")
        th_CallerPhone = DR_TICKET("caller_phone")
        th_CallerPhoneExt = DR_TICKET("caller_phone_ext")
        th_ContactName = DR_TICKET("contact")
        th_ContactPhone = DR_TICKET("contact_phone")
        th_ContactPhoneExt = DR_TICKET("contact_phone_ext")
        th_ContactFax = DR_TICKET("fax")
        th_ContactEmail = DR_TICKET("email")

        th_State = DR_TICKET("state")
        th_County = DR_TICKET("county")
        th_Place = DR_TICKET("place")
        th_Latitude = DR_TICKET("latitude")
        th_Longitude = DR_TICKET("longitude")

        '2005-05-02  New Code
        th_WorkType = DR_TICKET("work_type")
        th_DoneFor = DR_TICKET("done_for")
        th_Street = DR_TICKET("street")

        ' From, To and the cross streets are trimmed because they are compared, joined and
        ' searched for '@' below, where stray spaces would change the result.
        th_From = CStr(DR_TICKET("st_from_address")).Trim
        th_To = CStr(DR_TICKET("st_to_address")).Trim
        ' Starts as the single From address and is replaced by a From-To range further down when a
        ' distinct To exists.
        szTicketStreet = th_From

        th_Cross1 = CStr(DR_TICKET("cross1")).Trim
        th_Cross2 = CStr(DR_TICKET("cross2")).Trim
        th_Subdivision = DR_TICKET("subdivision")
        th_Lot = DR_TICKET("lot")
        th_SideOfStreet = DR_TICKET("side_of_st")
        th_SideOfLot = DR_TICKET("side_of_lot")
        th_ServiceSide = DR_TICKET("svc_side_of_st")

        th_Address1 = DR_TICKET("address1")
        th_City = DR_TICKET("city")
        th_State2 = DR_TICKET("cstate")
        th_Zip = DR_TICKET("zip")
        ' Stays empty unless the location column is non-null.
        th_Location = ""

        th_Boring = DR_TICKET("boring")
        ' Explosives, emergency and road-dig default to "N" and become "Y" only from their Boolean
        ' columns below. Boring is copied as stored.
        th_Explosives = "N"
        th_Emergency = "N"
        th_DigInRoad = "N"

        'New Code (Got Data)
        th_Remarks = ""
        th_Comments = ""
        th_TakenSource = ""
        th_WorkDateMeet = ""

        ' The taken_version column is not present in every table. Only when it exists are
        ' taken_source and taken_version joined with a space, for example "WEB 2". Otherwise Taken
        ' Source prints empty.
        If HELPER_HaveColumn(m_DT_Ticket, "taken_version") Then
            th_TakenSource = String.Format("{0} {1}", DR_TICKET("taken_source"), DR_TICKET("taken_version"))
        End If

        If bTicket_Meet Then
            ' The meet date text is filled only for meet tickets, so non-meet tickets show a blank
            ' Meet date on the Legal date line.
            th_WorkDateMeet = DT_Date_Meet.ToString("MM/dd/yy hh:mm tt")
        End If

        ' Remarks, comments and location may be DBNull. The checks keep CStr from being given a
        ' null, and these fields stay empty in that case.
        If Not IsDBNull(DR_TICKET("remarks")) Then
            th_Remarks = CStr(DR_TICKET("remarks")).Trim
        End If
        If Not IsDBNull(DR_TICKET("comments")) Then
            th_Comments = CStr(DR_TICKET("comments")).Trim
        End If
        If Not IsDBNull(DR_TICKET("location")) Then
            th_Location = DR_TICKET("location")
        End If

        ' The blasting, emergency and dig_in_road columns are converted from Object to Boolean, so
        ' each must hold a value that converts.
        If DR_TICKET("blasting") Then
            th_Explosives = "Y"
        End If
        If DR_TICKET("emergency") Then
            th_Emergency = "Y"
        End If
        If DR_TICKET("dig_in_road") Then
            th_DigInRoad = "Y"
        End If

        ' A range is shown only when To is non-empty and differs from From. For example, From
        ' "100" and To "200" give "100-200", while To "" or To "100" leaves just "100".
        If th_To.Length > 0 And th_From <> th_To Then
            szTicketStreet = String.Format("{0}-{1}", th_From, th_To)
        End If

        'get the original ticket.
        '---------------------------------------------
        If Not IsDBNull(DR_TICKET("original_ticket")) Then
            ' A number that is blank after trimming counts as no original ticket. The original
            ' date and account are read only for a real number, so those columns may be null
            ' otherwise.
            szOriginalTicketNumber = CStr(DR_TICKET("original_ticket")).Trim
            If szOriginalTicketNumber.Length > 0 Then
                DT_Date_Original = DR_TICKET("original_date")
                szOriginalOperatorAcct = DR_TICKET("original_account")
            End If
        End If

#End Region


        'NOW FORMAT THE GODDAM REPORT


#Region "Create Report"

        ' First line of the report: a constant prefix, the completed time, ticket-revision joined
        ' by a dash (ticket 12345 rev 2 gives "12345-2"), priority, type and lookup, with " MEET"
        ' appended for meet tickets.
        theSB.AppendFormat("MBRCDE 00000 UTAH {0} {1}-{2} {3} {4} {5}", _
         DT_Date_Completed.ToString("MM/dd/yy hh:mm tt"), _
         szTicket, _
         szTicketRevision, _
         szTicketPriority, _
         szTicketType, _
         szTicketLookup)

        If bTicket_Meet Then
            theSB.Append(" MEET")
        End If
        theSB.Append(vbCrLf)
        theSB.Append(vbCrLf)

        ' The free-text header is written only when non-empty, followed by a blank line.
        If szTicketHeader.Length > 0 Then
            theSB.Append(szTicketHeader & vbCrLf & vbCrLf)
        End If

        ' The Taken time here comes from the started column, not the completed time.
        theSB.AppendFormat("Ticket : {0} Rev: {1} Taken: {2}", _
         szTicket, _
         szTicketRevision, _
         DT_Date_Work_Start.ToString("MM/dd/yy hh:mm tt"))
        theSB.Append(vbCrLf)

        ' This line is always written; with no original ticket, the number and operator fields are
        ' blank.
        theSB.AppendFormat("Old Tkt: {0} Taken: {1} Oper: {2}", _
         szOriginalTicketNumber, _
         DT_Date_Original.ToString("MM/dd/yy hh:mm:ss tt"), _
         szOriginalOperatorAcct)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Submitted: {0} Oper: {1} Chan: {2} Ref: {3}", _
         DT_Date_Completed.ToString("MM/dd/yy hh:mm tt"), _
         szTicketOperatorAcct, _
         szTicketChannelName, _
         szTicketReferenceField)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Legal date: {0} Meet date: {1}", _
         DT_Date_Legal.ToString("MM/dd/yy hh:mm tt"), _
         th_WorkDateMeet)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Good Thru : {0} Update By: {1}", _
         DT_Date_Expires.ToString("MM/dd/yy hh:mm tt"), _
         DT_Date_Replace_By.ToString("MM/dd/yy hh:mm tt"))
        theSB.Append(vbCrLf)
        theSB.Append(vbCrLf)

        ' {1,-15:G} left-aligns the county in at least 15 characters. Longer names are not cut, so
        ' later columns shift.
        theSB.AppendFormat("State: {0} Cnty: {1,-15:G} Place: {2}", _
         th_State, th_County, th_Place)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Subdivision: {0,-40:G} Lot: {1}", th_Subdivision, th_Lot)
        theSB.Append(vbCrLf)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Address : {0}", szTicketStreet)
        theSB.Append(vbCrLf)

        iIdx1 = th_Street.IndexOf("@")
        If iIdx1 > 0 And iIdx1 < th_Street.Length - 1 Then
            theSB.AppendFormat("Street  : {0,-40:G} Coord: {1}", th_Street.Substring(0, iIdx1), _
             th_Street.Substring(iIdx1 + 1))
            theSB.Append(vbCrLf)
        Else
            theSB.AppendFormat("Street  : {0,-40:G} Coord: {1}", th_Street, "")
            theSB.Append(vbCrLf)
        End If

        ' Same '@' split rule as the street line, applied to the first cross street.
        iIdx1 = th_Cross1.IndexOf("@")
        If iIdx1 > 0 And iIdx1 < th_Cross1.Length - 1 Then
            theSB.AppendFormat("Cross 1 : {0,-40:G} Coord: {1}", th_Cross1.Substring(0, iIdx1), _
             th_Cross1.Substring(iIdx1 + 1))
            theSB.Append(vbCrLf)
        Else
            theSB.AppendFormat("Cross 1 : {0,-40:G} Coord: {1}", th_Cross1, "")
            theSB.Append(vbCrLf)
        End If

        ' Same '@' split rule, applied to the second cross street.
        iIdx1 = th_Cross2.IndexOf("@")
        If iIdx1 > 0 And iIdx1 < th_Cross2.Length - 1 Then
            theSB.AppendFormat("Cross 2 : {0,-40:G} Coord: {1}", th_Cross2.Substring(0, iIdx1), _
             th_Cross2.Substring(iIdx1 + 1))
            theSB.Append(vbCrLf)
        Else
            theSB.AppendFormat("Cross 2 : {0,-40:G} Coord: {1}", th_Cross2, "")
            theSB.Append(vbCrLf)
        End If

        ' Rd Excv shows the Y/N flag derived from dig_in_road.
        theSB.AppendFormat("Side of St    : {0} Side of Lot: {1} Rd Excv: {2}", _
         th_SideOfStreet, th_SideOfLot, th_DigInRoad)
        theSB.Append(vbCrLf)
        theSB.AppendFormat("Svc Side of St: {0}", th_ServiceSide)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Latitude: {0} Longitude: {1}", th_Latitude, th_Longitude)
        theSB.Append(vbCrLf)

        ' The label "Location: " is 10 characters, and the 10-space string given to DOWRAP matches
        ' that width so continuation lines align under the text.
        theSB.Append("Location: ")
        theSB.Append(DOWRAP(th_Location, 70, "          "))
        theSB.Append(vbCrLf)
        theSB.Append(vbCrLf)

        ' The label "Remarks : " is also 10 characters, matching the 10-space indent passed to
        ' DOWRAP.
        theSB.Append("Remarks : ")
        theSB.Append(DOWRAP(th_Remarks, 70, "          "))
        theSB.Append(vbCrLf)
        theSB.Append(vbCrLf)

        ' Grid names come from the polygon rows, five per line, each preceded by a space. After
        ' every fifth name a new line starts with the "         : " continuation label and the
        ' counter resets. For example, seven polygons give five names on the first line and two on
        ' the second.
        theSB.Append("Grids    : ")
        iIdx2 = 1
        iIdx3 = 0

        For Each DR_VERIFY In Me.m_DT_Ticket_Polygons.Rows
            If iIdx3 = 5 Then
                theSB.Append(vbCrLf)
                theSB.Append("         : ")
                iIdx3 = 0
            End If
            theSB.Append(" ")
            theSB.Append(CStr(DR_VERIFY("name")))
            iIdx3 += 1
        Next


        theSB.Append(vbCrLf)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Work type: {0}", th_WorkType)
        theSB.Append(vbCrLf)
        theSB.AppendFormat("Done for : {0}", th_DoneFor)

        theSB.Append(vbCrLf)

        ' The Meet column is rebuilt from the meet flag as Y or N, while the other flags were
        ' already set to Y/N above.
        theSB.AppendFormat("Ug/Oh/Both: {0} Expl/Blast: {1} Boring: {2} Emergency: {3} Meet: {4}", _
         szTicketUOB, _
         th_Explosives, _
         th_Boring, _
         th_Emergency, _
         IIf(bTicket_Meet, "Y", "N"))
        theSB.Append(vbCrLf)

        theSB.Append(vbCrLf)

        ' Phone numbers on this and the following lines go through HELPER_FormatPhone before being
        ' placed into the fixed-width layout.
        theSB.AppendFormat("Company : {0,-40:G} Phone: {1}", th_Operator, HELPER_FormatPhone(th_CompanyPhone))
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Co addr : {0}", th_Address1)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("City    : {0,-30:G} State: {1} Zip: {2}", th_City, th_State2, th_Zip)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Caller  : {0,-30:G} Phone: {1} Ext: {2} Type: {3}", _
         th_CallerName, HELPER_FormatPhone(th_CallerPhone), th_CallerPhoneExt, th_CallerType)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Contact : {0,-30:G} Phone: {1} Ext: {2}", _
         th_ContactName, HELPER_FormatPhone(th_ContactPhone), th_ContactPhoneExt)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Email   : {0}", th_ContactEmail)
        theSB.Append(vbCrLf)

        theSB.AppendFormat("Fax     : {0}", HELPER_FormatPhone(th_ContactFax))
        theSB.Append(vbCrLf)
        theSB.Append(vbCrLf)

        ' Only member rows whose show flag is true are listed. Each trimmed code is added with a
        ' leading space to a separate builder, so the whole list can be wrapped at 70 with
        ' "Members : " as the continuation prefix. For example, codes "AB " and "CD" give " AB
        ' CD".
        theSB.Append("Members : ")

        Dim theMembersSB As New System.Text.StringBuilder(512)
        For Each DR In Me.m_DT_Ticket_Members.Rows
            If DR("show") Then
                theMembersSB.AppendFormat(" {0}", CStr(DR("code")).Trim)
            End If
        Next
        theSB.Append(DOWRAP(theMembersSB.ToString, 70, "Members : "))
        theSB.Append(vbCrLf)

        theSB.Append(vbCrLf)
        ' Comments appear only when the comments tab is visible. "Comments: " and the continuation
        ' string "        : " are both 10 characters, so wrapped lines align.
        If theAppData.CommentsTabVisible Then
            theSB.AppendFormat("Comments: ")
            theSB.Append(DOWRAP(th_Comments, 70, "        : "))
            theSB.Append(vbCrLf)
        End If

        theSB.Append(vbCrLf)

        ' The completed timestamp is split into a four-digit-year date and a 12-hour time for this
        ' closing line.
        theSB.AppendFormat("Submitted date: {0} Time: {1} Taken Source: {2}", _
          DT_Date_Completed.ToString("MM/dd/yyyy"), _
          DT_Date_Completed.ToString("hh:mm tt"), th_TakenSource)
        theSB.Append(vbCrLf)


        'show member contacts
        If bShowMemberContacts Then
            If Not m_DT_Member_Contacts Is Nothing Then
                theSB.Append(vbCrLf)
                theSB.Append(vbCrLf)
                theSB.Append("Code       Phone Number  Name / Description")
                theSB.Append(vbCrLf)
                theSB.Append("---------- ------------  ----------------------------------------")
                theSB.Append(vbCrLf)
                For Each DR In m_DT_Member_Contacts.Rows
                    Dim th_mem_contact_phone As String = ""
                    Dim th_mem_contact_name As String = ""
                    Dim th_mem_contact_desc As String = ""
                    ' Null phone, name and description are replaced by empty strings before
                    ' formatting. The description line reads the column directly, and a DBNull
                    ' there formats as empty text, leaving only the indent.
                    If Not IsDBNull(DR("phone")) Then
                        th_mem_contact_phone = DR("phone")
                    End If
                    If Not IsDBNull(DR("name")) Then
                        th_mem_contact_name = DR("name")
                    End If
                    If Not IsDBNull(DR("description")) Then
                        th_mem_contact_desc = DR("description")
                    End If

                    theSB.AppendFormat("{0,-10:G} {1,-12:G}  {2}", _
                      DR("code"), _
                      HELPER_FormatPhone(th_mem_contact_phone), _
                      th_mem_contact_name)

                    theSB.Append(vbCrLf)
                    theSB.AppendFormat("{0,-25:G}{1}", " ", DR("description"))
                    theSB.Append(vbCrLf)
                Next
            End If
        End If

        ' Two blank lines separate the summary from whichever of the detail or delivery tables
        ' follow.
        If bShowDetailData Or bShowDeliveries Then
            theSB.Append(vbCrLf)
            theSB.Append(vbCrLf)
        End If


        If bShowDetailData Then
            ' The member table needs at least one member row and a visible members tab. Names are
            ' cut to 25 characters so the flag columns stay aligned under the header.
            If Me.m_DT_Ticket_Members.Rows.Count > 0 And theAppData.MembersTabVisible Then
                theSB.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Shp Opr Sty Ctr" & vbCrLf)
                theSB.Append("============================================================================" & vbCrLf)

                For Each DR In m_DT_Ticket_Members.Rows
                    Dim sTemp As String = DR("name")
                    If sTemp.Length > 25 Then sTemp = sTemp.Substring(0, 25)

                    ' Act is inverted from rem_inactive: a member marked inactive shows "N". Shw
                    ' and Dlv come from the show and deliver flags.
                    theSB.Append(DR("code").PadRight(10) & " " & sTemp.PadRight(25) & " " & _
                    IIf(DR("rem_inactive"), "N", "Y") & "   " & _
                    IIf(DR("show"), "Y", "N") & "   " & _
                    IIf(DR("deliver"), "Y", "N") & "   ")
                    ' Each rule column is a two-character pair, "A" for add and "R" for remove,
                    ' padded to 4. For example, add_county true and rem_county false give "A" plus
                    ' three spaces, and both true give "AR" plus two spaces.
                    theSB.Append((IIf(DR("add_county"), "A", " ") & IIf(DR("rem_county"), "R", " ")).padright(4))
                    theSB.Append((IIf(DR("add_place"), "A", " ") & IIf(DR("rem_place"), "R", " ")).padright(4))
                    theSB.Append((IIf(DR("add_polygon"), "A", " ") & IIf(DR("rem_polygon"), "R", " ")).padright(4))
                    theSB.Append((IIf(DR("add_street"), "A", " ") & IIf(DR("rem_street"), "R", " ")).padright(4))
                    theSB.Append((IIf(DR("add_operator"), "A", " ") & IIf(DR("rem_operator"), "R", " ")).padright(4))
                    theSB.Append((IIf(DR("add_strategy"), "A", " ") & IIf(DR("rem_strategy"), "R", " ")).padright(4))
                    ' The contractor column only has a remove flag, so it shows "R" or a blank.
                    theSB.Append(IIf(DR("rem_contractor"), "R", " ").padright(4) & vbNewLine)
                Next
                theSB.Append(vbCrLf)
            End If
        End If

        ' Deliveries are shown for either flag, but only when the ticket and revision are
        ' non-empty and the delivery table exists with rows.
        If bShowDetailData Or bShowDeliveries Then
            If szTicket.Length > 0 And szTicketRevision.Length > 0 Then
                If Not m_DT_Ticket_Deliveries Is Nothing Then
                    If m_DT_Ticket_Deliveries.Rows.Count > 0 Then
                        theSB.Append("Member     Name                           Delivered              Seq#  Type SID" & vbCrLf)
                        theSB.Append("===============================================================================" & vbCrLf)

                        ' The sys_id column is optional. When it is missing, the SID column prints
                        ' a constant "A" instead.
                        Dim bHaveSysID As Boolean = HELPER_HaveColumn(m_DT_Ticket_Deliveries, "sys_id")
                        For Each DR_DELV In Me.m_DT_Ticket_Deliveries.Rows
                            Dim sTemp As String = DR_DELV("name")
                            ' Names are cut to 30 characters to fit the 30-wide Name column.
                            If sTemp.Length > 30 Then sTemp = sTemp.Substring(0, 30)
                            If bHaveSysID Then
                                theSB.Append( _
                                   DR_DELV("code").ToString.PadRight(10) & _
                                   " " & sTemp.PadRight(30) & " " & _
                                   Format(DR_DELV("delivered"), "MM/dd/yyyy hh:mm:ss tt") & " " & _
                                   DR_DELV("sequence").ToString.PadRight(5) & " " & _
                                   DR_DELV("destination_type").ToString.PadRight(4) & " " & _
                                   DR_DELV("sys_id") & vbNewLine)
                            Else
                                theSB.Append( _
                                   DR_DELV("code").ToString.PadRight(10) & _
                                   " " & sTemp.PadRight(30) & " " & _
                                   Format(DR_DELV("delivered"), "MM/dd/yyyy hh:mm:ss tt") & " " & _
                                   DR_DELV("sequence").ToString.PadRight(5) & " " & _
                                   DR_DELV("destination_type").ToString.PadRight(4) & " A" & vbNewLine)
                            End If
                        Next
                        theSB.Append(vbCrLf)
                    End If
                End If
            End If
        End If

        ' Polygon, verify and response tables appear only with detail data and a non-empty ticket
        ' and revision.
        If bShowDetailData Then
            If szTicket.Length > 0 And szTicketRevision.Length > 0 Then


                'polygons
                '-------------------------------------------------------------------------
                If Not m_DT_Ticket_Polygons Is Nothing AndAlso m_DT_Ticket_Polygons.Rows.Count > 0 Then
                    ' The polygon table also needs the polygon tab to be visible. The show and
                    ' add_operator columns are optional: a missing show column prints "Y" and a
                    ' missing add_operator column prints "N", which is why there are four
                    ' branches.
                    If theAppData.PolygonTabVisible Then
                        theSB.Append("Grid             Polygon   Show Add" & vbCrLf)
                        theSB.Append("===================================" & vbCrLf)

                        Dim bHaveShow As Boolean = HELPER_HaveColumn(m_DT_Ticket_Polygons, "show")
                        Dim bHaveAdd As Boolean = HELPER_HaveColumn(m_DT_Ticket_Polygons, "add_operator")

                        For Each DR_VERIFY In Me.m_DT_Ticket_Polygons.Rows
                            If bHaveShow Then
                                If bHaveAdd Then
                                    ' The grid name is padded to 16 and the polygon to 9, so the
                                    ' Y/N values fall under the Show and Add headings.
                                    theSB.Append(CStr(DR_VERIFY("name")).PadRight(16) & " " & DR_VERIFY("polygon").ToString.PadRight(9) & " " & IIf(DR_VERIFY("show"), "Y", "N") & "    " & IIf(DR_VERIFY("add_operator"), "Y", "N") & vbCrLf)
                                Else
                                    theSB.Append(CStr(DR_VERIFY("name")).PadRight(16) & " " & DR_VERIFY("polygon").ToString.PadRight(9) & " " & IIf(DR_VERIFY("show"), "Y", "N") & "    N" & vbCrLf)
                                End If
                            Else
                                If bHaveAdd Then
                                    theSB.Append(CStr(DR_VERIFY("name")).PadRight(16) & " " & DR_VERIFY("polygon").ToString.PadRight(9) & " Y    " & IIf(DR_VERIFY("add_operator"), "Y", "N") & vbCrLf)
                                Else
                                    theSB.Append(CStr(DR_VERIFY("name")).PadRight(16) & " " & DR_VERIFY("polygon").ToString.PadRight(9) & " Y    N" & vbCrLf)
                                End If
                            End If
                        Next
                        theSB.Append(vbCrLf)
                    End If
                End If

                '   'verifies
                '   '-------------------------------------------------------------------------
                If Not m_DT_Ticket_Verifies Is Nothing Then
                    If m_DT_Ticket_Verifies.Rows.Count > 0 Then
                        If theAppData.VerifiesTabVisible Then
                            theSB.Append("Verified               Ticket     Rev Type Account" & vbCrLf)
                            theSB.Append("==================================================" & vbCrLf)
                            For Each DR_VERIFY In Me.m_DT_Ticket_Verifies.Rows
                                theSB.Append( _
                                 Format(DR_VERIFY("verified"), "MM/dd/yyyy hh:mm:ss tt") & " " & _
                                 DR_VERIFY("ticket").ToString.PadRight(10) & " " & _
                                 DR_VERIFY("revision").ToString.PadRight(3) & "  " & _
                                 DR_VERIFY("verified_type").ToString.PadRight(3) & " " & _
                                 DR_VERIFY("account") & vbCrLf _
                                )

                            Next
                            theSB.Append(vbCrLf)
                        End If
                    End If
                End If

                '   'responses
                '   '-------------------------------------------------------------------------
                If Not m_DT_Ticket_Responses Is Nothing Then
                    If m_DT_Ticket_Responses.Rows.Count > 0 Then

                        theSB.Append("Member        Response   Responded               Scheduled              SysID")
                        theSB.Append(vbCrLf)
                        theSB.Append("=============================================================================")
                        theSB.Append(vbCrLf)
                        For Each DR_RESP In Me.m_DT_Ticket_Responses.Rows
                            ' The response column is converted to String directly, so it must not
                            ' be null.
                            Dim sTemp As String = DR_RESP("response")

                            theSB.Append(CStr(DR_RESP("code")).PadRight(14))
                            theSB.Append(sTemp.PadRight(11))
                            theSB.Append(CDate(DR_RESP("responded")).ToString("MM/dd/yyyy hh:mm:ss tt"))
                            theSB.Append("  ")
                            ' A missing scheduled time is replaced by 25 spaces, matching the
                            ' 22-character "MM/dd/yyyy hh:mm:ss tt" text plus its 3 trailing
                            ' spaces, so SysID stays in the same column.
                            If Not IsDBNull(DR_RESP("scheduled")) Then
                                theSB.Append(CDate(DR_RESP("scheduled")).ToString("MM/dd/yyyy hh:mm:ss tt"))
                                theSB.Append("   ")
                            Else
                                theSB.Append("                         ")
                            End If
                            theSB.Append(CStr(DR_RESP("sys_id")))
                            theSB.Append(vbCrLf)
                        Next
                        theSB.Append(vbCrLf)

                        'show the legend
                        theSB.Append("              Response   Description")
                        theSB.Append(vbCrLf)
                        theSB.Append("              ===============================================================")
                        theSB.Append(vbCrLf)
                        Dim theResp As CResponseType
                        For Each theResp In theAppData.m_RESPONSE_TYPES
                            If theResp.m_bAllowed Then
                                theSB.AppendFormat("              {0,-10:G} {1}{2}", theResp.m_szAbbrev, theResp.m_szDescription, vbCrLf)
                            End If
                        Next


                        theSB.Append(vbCrLf)
                        theSB.Append(vbCrLf)

                    End If
                End If

            End If
        End If

        ' The result is returned by assigning to the function name, giving the whole report as one
        ' string.
        GetFormattedTicket_UTAH = theSB.ToString

#End Region

    End Function

#End Region


End Class
