' Builds the plain-text call-center report for the ticket held in this class, plus a helper that
' puts dashes into ten-digit phone numbers. GetFormattedTicket_MISSDIG copies the first row of
' m_DT_Ticket into locals, then writes fixed-width labelled lines into one StringBuilder. It also
' reads the grid, member, delivery, verify and response tables that the class keeps alongside the
' ticket, so those tables must be loaded before the call. Two flags choose which tables are added
' after the summary. Option Strict Off lets the code assign DataRow items straight to String, Date
' and Boolean locals and make late-bound calls such as PadRight on an Object.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Public Class CTicketData
    '=============================================================
    'Background: member variables
    '=============================================================

    'BACKGROUND: The CTicketData class is a collection of related
    'tables and functions used to fetch and/or save a ticket
    'using a variety of techniques and objects

    
    '=============================================================
    'Background: individual private formating functions
    '=============================================================
    Private Function HELPER_FormatPhone(ByVal szPhone As String) As String

        ' Only a string of exactly ten characters is split 3-3-4, so "8887779638" becomes
        ' "888-777-9638". Any other length, including an empty string or one that already has
        ' dashes, is returned unchanged.
        If szPhone.Length = 10 Then
            Return String.Format("{0}-{1}-{2}", szPhone.Substring(0, 3), szPhone.Substring(3, 3), szPhone.Substring(6))
        Else
            Return szPhone
        End If

    End Function


    ''' <summary>
    ''' Returns the whole report with CRLF line ends. theAppData is used only for the response
    ''' legend at the end. bShowDeliveries adds the deliveries table. bShowDetailData adds the
    ''' deliveries table as well as the member, grid, verify and response tables.
    ''' </summary>
    Private Function GetFormattedTicket_MISSDIG(ByRef theAppData As AppData, _
                                                 ByVal bShowDetailData As Boolean, _
                                                 ByVal bShowDeliveries As Boolean) As String

        'BACKGROUND: the Missdig version is a specific format that
        'is structured specifically for the call center functions and employees.
        'it bears little resemblance to the general revision except
        'for the fact that some common housekeeping tables are commonly
        'used

        Dim outString As New StringBuilder(4096)
        Dim drTicket As DataRow
        Dim szTktNumber As String
        Dim szTktRevision As String
        Dim szTktPriority As String
        Dim szTktType As String
        Dim szTktCategory As String
        Dim szTktLookup As String
        Dim bMeet As Boolean
        Dim szTktUOB As String
        Dim szTktOperator As String
        Dim szOrigTktNumber As String
        Dim szOrigTktOperator As String
        ' Keeps its default Date value when the ticket has no original ticket, so the "Org Tkt"
        ' line then prints that default formatted as "01/01/01  00:00".
        Dim dtOrigTktDate As Date
        Dim dtTicketCompleted As Date
        Dim dtTicketWorkDate As Date
        Dim dtTicketExpires As Date
        Dim szTktCompany As String
        Dim szCallerName As String
        Dim szCallerPhone As String
        Dim szCallerPhoneExt As String
        Dim szFieldName As String
        Dim szFieldPhone As String
        Dim szFieldPhoneExt As String
        Dim szFieldFax As String
        Dim szFieldEmail As String
        Dim szTktCounty As String
        Dim szTktPlace As String
        Dim szTktLatitude As String
        Dim szTktLongitude As String
        Dim szTktWorkType As String
        Dim szTktDoneFor As String
        Dim szTktStreet As String
        Dim szTktStreetAddress As String
        Dim szTktToStreetAddress As String
        Dim szTktFromAddress As String
        Dim szTktCross1 As String
        Dim szTktCrossDir1 As String
        Dim szTktCross2 As String
        Dim szTktCrossDir2 As String
        Dim szTktSubdivision As String
        Dim szTktLotNumbers As String
        Dim drItem As DataRow
        Dim szTktBoring As String
        Dim szTktMemberLocationInfo As String
        Dim nCol As Integer
        Dim nIter As Integer
        Dim dr As DataRow
        Dim szTktInstructions As String
        Dim szTktOnGoingProject As String
        Dim szTktRR As String
        Dim sb As StringBuilder
        Dim sTktShape As String


        'get the datarow we're interested in
        drTicket = m_DT_Ticket.Rows(0)
        ' Only the first row is used, so an empty ticket table throws here. The completed time
        ' fills both the first line and the "Rcvd" field of line two.
        dtTicketCompleted = drTicket.Item("completed")

        'start building our ticket
        With drTicket
            ' These columns are converted implicitly with no IsDBNull check, so each must hold a
            ' value. Only remarks, location and original_ticket are tested for DBNull below.
            szTktNumber = .Item("ticket")
            szTktRevision = .Item("revision")
            szTktPriority = .Item("priority")
            szTktType = .Item("type")
            szTktCategory = .Item("category")
            szTktLookup = .Item("lookup")
            bMeet = .Item("meet")
            ' Upper-casing lets the later "U" and "O" tests match either case.
            szTktUOB = CType(.Item("uob"), String).ToUpper()
            szTktOperator = .Item("account")

            ' The original-ticket fields start empty so that line three prints blanks when there
            ' is no original ticket.
            szOrigTktNumber = ""
            szOrigTktOperator = ""

            dtTicketWorkDate = .Item("work_date")
            dtTicketExpires = .Item("expires")

            szTktCompany = .Item("name")
            szCallerName = .Item("caller")
            szCallerPhone = .Item("caller_phone")
            szCallerPhoneExt = .Item("caller_phone_ext")

            szFieldName = .Item("contact")
            szFieldPhone = .Item("contact_phone")
            szFieldPhoneExt = .Item("contact_phone_ext")
            szFieldFax = .Item("fax")
            szFieldEmail = .Item("email")

            szTktCounty = .Item("county")
            szTktPlace = .Item("place")
            szTktLatitude = .Item("latitude")
            szTktLongitude = .Item("longitude")

            szTktWorkType = .Item("work_type")
            szTktDoneFor = .Item("done_for")
            szTktStreet = .Item("street")

            ' Both addresses are trimmed so that padding cannot make equal values compare as
            ' different in the range test below.
            szTktFromAddress = CType(.Item("st_from_address"), String).Trim()
            szTktToStreetAddress = CType(.Item("st_to_address"), String).Trim()
            ' The single address is the default; it becomes a range only when a different
            ' to-address exists.
            szTktStreetAddress = szTktFromAddress

            ' Cross streets are trimmed because their length later decides whether each x-st line
            ' is written at all.
            szTktCross1 = CType(.Item("cross1"), String).Trim()
            szTktCrossDir1 = .Item("c1_direction")
            szTktCross2 = CType(.Item("cross2"), String).Trim()
            szTktCrossDir2 = .Item("c2_direction")

            szTktSubdivision = .Item("subdivision")
            szTktLotNumbers = .Item("lot_numbers")

            szTktMemberLocationInfo = ""
            ' The three flags default to "N" and become "Y" only when the matching Boolean column
            ' is true.
            szTktOnGoingProject = "N"
            szTktRR = "N"
            szTktBoring = "N"
            szTktInstructions = ""

            ' Remarks and location may be DBNull, in which case they stay empty.
            If Not IsDBNull(.Item("remarks")) Then
                szTktInstructions = CType(.Item("remarks"), String).Trim()
            End If

            If Not IsDBNull(.Item("location")) Then
                szTktMemberLocationInfo = .Item("location")
            End If

            If .Item("boring") Then
                szTktBoring = "Y"
            End If

            If .Item("on_going_job") Then
                szTktOnGoingProject = "Y"
            End If

            If .Item("rr") Then
                szTktRR = "Y"
            End If

            ' For example, from "1234" and to "1250" give "1234-1250", while a to-address of
            ' "1234" or "" leaves just "1234".
            If szTktToStreetAddress.Length > 0 And szTktFromAddress <> szTktToStreetAddress Then
                szTktStreetAddress = String.Format("{0}-{1}", szTktFromAddress, szTktToStreetAddress)
            End If

            'get the original ticket stuff
            If Not IsDBNull(.Item("original_ticket")) Then
                ' The original date and account are read only when the trimmed number is not
                ' empty. A blank but non-null value leaves all three fields at their defaults.
                szOrigTktNumber = CType(.Item("original_ticket"), String).Trim()

                If szOrigTktNumber.Length > 0 Then
                    dtOrigTktDate = .Item("original_date")
                    szOrigTktOperator = .Item("original_account")
                End If
            End If

            'only the known categories are shown
            If szTktCategory <> "DSGN" And _
               szTktCategory <> "SRVY" And _
               szTktCategory <> "MEET" And _
                szTktCategory <> "RSND" Then
                ' Any other category is blanked, but its format slot still leaves a trailing space
                ' on the first line.
                szTktCategory = ""
            End If
        End With

        'the first line contains MBRCDE, RCVD DTTM, TICKET NumberRevision, PRIORITY, TYPE, LOOKUP, CATEGORY
        'MBRCDE 00001 MISSDIGa 08/23/02 09:56:16 0206280949-03 ROUTNE Y REMARK DSGN

        outString.AppendFormat("MBRCDE 00001 MISSDIGa {0} {1}-{2} {3} {4} {5} {6}", _
                                                       dtTicketCompleted.ToString("MM/dd/yy HH:mm:ss"), _
                                                       szTktNumber, szTktRevision, _
                                                       szTktPriority, szTktType, _
                                                       szTktLookup, szTktCategory)
        'note - meets are put in at the very end of the first line
        'MBRCDE 00001 MISSDIGa 01/24/00 22:30:28 0001240631-00 REC ST Y REMARK WXFRMT MEET
        If bMeet Then
            ' A meet is flagged after the category slot, so it lands at the very end of the first
            ' line.
            outString.Append(" MEET")
        End If
        ' terminate first line
        outString.Append(vbCrLf)

        'and terminate the mbrcde line.
        outString.Append(vbCrLf)

        'u/o remarks go into the body instead of a "uob" line
        If szTktUOB = "U" Then
            ' The U and O banners are exclusive tests; any other uob value writes no banner.
            outString.AppendFormat("**** Underground ****{0}", vbCrLf)
        End If

        If szTktUOB = "O" Then
            outString.AppendFormat("**** Overhead ****{0}", vbCrLf)
        End If

        'line two
        ' Ticket  : 0206280949-03 Rcvd: 08/23/02  09:56  Oper: OPERATOR01
        outString.AppendFormat("Ticket  : {0}  Rcvd: {1}   Oper: {2}   Rev: {3}", _
                               szTktNumber, _
                               dtTicketCompleted.ToString("MM/dd/yy  HH:mm"), _
                               szTktOperator, _
                               szTktRevision)
        ' terminate line
        outString.Append(vbCrLf)

        'line three
        ' Org Tkt : 0202111554-00  Rcvd: 02/12/02  14:02  Oper: OPERATOR02
        outString.AppendFormat("Org Tkt : {0}  Rcvd: {1}   Oper: {2}", _
                               szOrigTktNumber, _
                               dtOrigTktDate.ToString("MM/dd/yy  HH:mm"), _
                               szOrigTktOperator)
        ' terminate line
        outString.Append(vbCrLf)

        ' Adds a blank line between the original-ticket line and the dig-start line.
        outString.Append(vbCrLf)

        'line four - add "*** JOINT MEET ***"
        ' Digstart: 08/23/02   Time: 09:56  *** JOINT MEET ***
        outString.AppendFormat("Digstart: {0}   Time: {1}", _
                               dtTicketWorkDate.ToString("MM/dd/yy"), _
                               dtTicketWorkDate.ToString("HH:mm"))
        ' The meet flag marks the dig-start line too, not only the first line.
        If bMeet Then
            outString.Append("  *** JOINT MEET ***")
        End If

        outString.Append(vbCrLf)

        'line five
        ' Tkt Life: 09/03/02   Time: 09:44
        outString.AppendFormat("Tkt Life: {0}   Time: {1}", _
                               dtTicketExpires.ToString("MM/dd/yy"), _
                               dtTicketExpires.ToString("HH:mm"))
        ' terminate line
        outString.Append(vbCrLf)

        'line six
        outString.Append(vbCrLf)

        'line seven- formatting company/firm name and caller name
        ' Firm    : FIRMNAME                            Caller: CALLERNAME
        '         : 1234567890123456789012345678901234567890123456789012345
        outString.AppendFormat("Firm    : {0,-35:G} Caller: {1}", _
                               szTktCompany, _
                               szCallerName)
        ' Ends the firm line. The -35 alignment left-pads the company name to 35 characters; a
        ' longer name is not cut and pushes "Caller" to the right.
        outString.Append(vbCrLf)

        'line eight
        ' Phone   : 888-777-9638  Ext:              Fax   : 888-777-9639
        outString.AppendFormat("Phone   : {0}  Ext: {1,-12:G}     Fax   : {2}", _
                               HELPER_FormatPhone(szCallerPhone), _
                               szCallerPhoneExt, _
                               HELPER_FormatPhone(szFieldFax))
        ' terminate line
        outString.Append(vbCrLf)

        'line nine
        ' E-mail  : contact@firm.example
        outString.AppendFormat("E-mail  : {0}", _
                               szFieldEmail)
        ' terminate line
        outString.Append(vbCrLf)

        'line ten, add the field contact, phone and fax
        ' FieldCnt: CONTACT NAME                   Number: 888-777-9640
        '           12345678901234567890123456789012345678901234567890123456
        outString.AppendFormat("FieldCnt: {0,-30:G} Number: {1}", _
                               szFieldName, _
                               HELPER_FormatPhone(szFieldPhone))
        ' Ends the field-contact line. Only the field phone goes through the dash helper; on the
        ' phone line above, the caller phone and the fax are formatted the same way.
        outString.Append(vbCrLf)

        'line eleven
        outString.Append(vbCrLf)

        'line twelve
        ' County  : COUNTYNAME        Place : PLACENAME
        outString.AppendFormat("County  : {0,-15:G}   Place : {1}", _
                               szTktCounty, _
                               szTktPlace)
        ' terminate line
        outString.Append(vbCrLf)


        'line thirteen
        outString.Append(vbCrLf)


        'line fourteen
        ' Grids   : CD234 CD345 CD678 CD789 CD890
        '         : 12345678901234567890123456789012345678901234567890 
        outString.Append("Grids   :")

        ' five grids per line
        nCol = 1
        ' nIter counts grids on the current output line and resets after five. For example, 12
        ' grids print as lines of 5, 5 and 2, and each continuation line starts with the "
        ' :" label.
        nIter = 0

        ' With no grid rows, the Grids line holds only its label.
        For Each dr In m_DT_Ticket_Polygons.Rows
            If nIter = 5 Then
                outString.Append(vbCrLf)
                outString.Append("        :")
                nIter = 0
            End If

            outString.Append(" ")
            outString.Append(CStr(dr.Item("name")))
            nIter += 1
        Next

        outString.Append(vbCrLf)

        'polygon section - if we have a polygon to spit
        sTktShape = GetTicketShapeVertexString()

        ' The bounding-box block is written only when the shape string is not empty.
        If sTktShape.Length > 0 Then
            Dim mline As New PolyMap.MapPoly(sTktShape)
            Dim mybox As PolyMap.MapRect = mline.Extent(Nothing)

            ' Bottom is labelled max y and Top min y. The four corners are printed in the order
            ' (miny,minx), (miny,maxx), (maxy,maxx), (maxy,minx), which walks around the
            ' rectangle. Values are rounded to six decimal places.
            Dim myMaxy As String = Format(mybox.Bottom, "##.#####0")
            Dim myMiny As String = Format(mybox.Top, "##.#####0")
            Dim myMinx As String = Format(mybox.Left, "###.#####0")
            Dim myMaxx As String = Format(mybox.Right, "###.#####0")

            ' Polygon : 35.072665/-98.738854 35.072665/-98.687635
            '         : 35.054482/-98.687635 35.054482/-98.738854

            outString.AppendFormat("Polygon : {0}/{1} {2}/{3}", myMiny, myMinx, myMiny, myMaxx)
            ' The first two corners go on the "Polygon :" line and the other two on an indented
            ' continuation line.
            outString.Append(vbCrLf)
            outString.AppendFormat("        : {0}/{1} {2}/{3}", myMaxy, myMaxx, myMaxy, myMinx)
            outString.Append(vbCrLf)


        End If


        'line 15
        ' Lat     : 35.04573         Long: -96.5333
        outString.AppendFormat("Lat     : {0,-10:G}    Long: {1}", _
                               szTktLatitude, _
                               szTktLongitude)
        ' Latitude and longitude are printed as stored strings, with latitude left-padded to ten
        ' characters.
        outString.Append(vbCrLf)

        'line 16
        ' Work Typ: BURY SERVICE LINE       Done For: DONE FOR NAME
        outString.AppendFormat("Work Typ: {0,-26:G}      Done For: {1}", _
                               szTktWorkType, _
                               szTktDoneFor)
        outString.Append(vbCrLf)

        'line 17
        ' Address : 1234 MAIN AVE
        outString.AppendFormat("Address : {0}", _
                               szTktStreetAddress)
        ' The address is either the single from-address or the from-to range built above.
        outString.Append(vbCrLf)

        'line 17.1
        outString.AppendFormat("Street  : {0}", _
                               szTktStreet)
        outString.Append(vbCrLf)


        'line 18
        ' 1st x-st: Dir N of BROADWAY
        If szTktCross1.Length > 0 Then
            ' The direction comes before "of", giving "Dir N of BROADWAY". The line is skipped
            ' when the trimmed cross street is empty.
            outString.AppendFormat("1st x-st: Dir {0} of {1}", _
                                   szTktCrossDir1, _
                                   szTktCross1)
            outString.Append(vbCrLf)
        End If

        'line 19
        ' 2nd x-st: Dir S of MAIN
        If szTktCross2.Length > 0 Then
            ' The second cross street follows the same rule as the first and may appear without
            ' the first.
            outString.AppendFormat("2nd x-st: Dir {0} of {1}", _
                                   szTktCrossDir2, _
                                   szTktCross2)
            outString.Append(vbCrLf)
        End If

        'line 20
        ' Subdivsn: SUBDIVISION NAME           Lots: 123 ~ 234-345 ~
        outString.AppendFormat("Subdivsn: {0,-25:G}  Lots: {1}", _
                               szTktSubdivision, _
                               szTktLotNumbers)
        ' Ends the subdivision line. The subdivision is padded to 25 characters; the lot numbers
        ' are printed as stored.
        outString.Append(vbCrLf)

        'line 22
        outString.Append("Stk Info: ")
        ' The label for the first line is written by hand, and DOWRAP gets the text, 70 and the
        ' indented continuation label.
        outString.Append(DOWRAP(szTktMemberLocationInfo, 70, "        : "))
        outString.Append(vbCrLf)

        'line 24
        ' Boring  : N  On-going project: Y  Working In or Near R/R Easement: N
        outString.AppendFormat("Boring  : {0}  On-going project: {1}  Working In or Near R/R Easement: {2}", _
                               szTktBoring, _
                               szTktOnGoingProject, _
                               szTktRR)
        outString.Append(vbCrLf)

        'line 25
        outString.Append(vbCrLf)


        'line 26
        outString.Append("AddlInfo: ")
        ' The remarks trimmed above go through DOWRAP with the same width and continuation label
        ' as the location text.
        outString.Append(DOWRAP(szTktInstructions, 70, "        : "))
        outString.Append(vbCrLf)

        'line 27
        outString.Append(vbCrLf)

        'line 28
        ' Members : MEMBER1 MEMBER2 MEMBER3 MEMBER4 MEMBER5
        outString.Append("Members : ")
        sb = New System.Text.StringBuilder(512)
        For Each drItem In m_DT_Ticket_Members.Rows
            ' Only members with show set are listed. Each trimmed code is prefixed by a space, so
            ' codes "AAA " and "BBB" build " AAA BBB".
            If drItem.Item("show") Then
                sb.AppendFormat(" {0}", CType(drItem.Item("code"), String).Trim())
            End If
        Next
        ' Unlike the two other DOWRAP calls, the continuation label here repeats "Members : ".
        outString.Append(DOWRAP(sb.ToString(), 70, "Members : "))
        outString.Append(vbCrLf)

        ' Three blank lines separate the summary from whichever tables follow.
        If bShowDetailData Or bShowDeliveries Then
            outString.Append(vbCrLf)
            outString.Append(vbCrLf)
            outString.Append(vbCrLf)
        End If

        ' The member table is skipped when there are no member rows, even if detail data was
        ' requested.
        If bShowDetailData AndAlso m_DT_Ticket_Members.Rows.Count > 0 Then
            'members table header
            outString.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Shp Opr Sty Ctr" & vbCrLf)
            'members table header line
            outString.Append("============================================================================" & vbCrLf)


            For Each dr In m_DT_Ticket_Members.Rows
                ' Names are cut to 25 characters so the flag columns stay aligned under the
                ' header.
                szFieldName = dr.Item("name")


                If szFieldName.Length > 25 Then
                    szFieldName = szFieldName.Substring(0, 25)
                End If
                ' The Act column prints "N" when rem_inactive is true and "Y" otherwise. The code
                ' column relies on a late-bound PadRight call on the raw item.
                outString.Append(dr.Item("code").PadRight(10) & " " & _
                                 szFieldName.PadRight(25) & " " & _
                                 IIf(dr.Item("rem_inactive"), "N", "Y") & "   " & _
                                 IIf(dr.Item("show"), "Y", "N") & "   " & _
                                 IIf(dr.Item("deliver"), "Y", "N") & "   ")
                ' Each pair cell holds A when its add flag is set and R when its remove flag is
                ' set, padded to four characters. For example, add only gives "A   " and both give
                ' "AR  ".
                outString.Append((IIf(dr.Item("add_county"), "A", " ") & IIf(dr.Item("rem_county"), "R", " ")).padright(4))
                outString.Append((IIf(dr.Item("add_place"), "A", " ") & IIf(dr.Item("rem_place"), "R", " ")).padright(4))
                outString.Append((IIf(dr.Item("add_polygon"), "A", " ") & IIf(dr.Item("rem_polygon"), "R", " ")).padright(4))
                outString.Append((IIf(dr.Item("add_street"), "A", " ") & IIf(dr.Item("rem_street"), "R", " ")).padright(4))
                outString.Append((IIf(dr.Item("add_operator"), "A", " ") & IIf(dr.Item("rem_operator"), "R", " ")).padright(4))
                outString.Append((IIf(dr.Item("add_strategy"), "A", " ") & IIf(dr.Item("rem_strategy"), "R", " ")).padright(4))
                ' The contractor column has no add flag, so it shows only R or a blank.
                outString.Append(IIf(dr.Item("rem_contractor"), "R", " ").padright(4) & vbCrLf)

            Next

            outString.Append(vbCrLf)

        End If

        'deliveries are shown whenever details or deliveries are requested

        '  Member     Name                           Delivered              Seq#  Type SID
        '===============================================================================
        '1112344425 MEMBER NAME                    12/22/2001 04:16:33 PM 1     1    306
        If (bShowDetailData Or bShowDeliveries) AndAlso (szTktNumber.Length > 0 And szTktRevision.Length > 0) AndAlso m_DT_Ticket_Deliveries IsNot Nothing Then
            ' This table needs either flag, a non-empty ticket number and revision, a loaded
            ' deliveries table and at least one row.
            If m_DT_Ticket_Deliveries.Rows.Count > 0 Then
                'members table header
                outString.Append("Member     Name                           Delivered              Seq#  Type SID" & vbCrLf)
                'members table header line
                outString.Append("===============================================================================" & vbCrLf)

                For Each drItem In m_DT_Ticket_Deliveries.Rows
                    ' Names are cut to 30 characters to fit the wider Name column of this table.
                    szFieldName = drItem.Item("name")
                    If szFieldName.Length > 30 Then
                        szFieldName = szFieldName.Substring(0, 30)
                    End If
                    ' The delivery time uses a 12-hour clock with AM/PM. sys_id is the last column
                    ' and is not padded.
                    outString.Append(drItem.Item("code").ToString().PadRight(10) & " " & _
                                     szFieldName.PadRight(30) & " " & _
                                     Format(drItem.Item("delivered"), "MM/dd/yyyy hh:mm:ss tt") & " " & _
                                     drItem.Item("sequence").ToString().PadRight(5) & " " & _
                                     drItem.Item("destination_type").ToString().PadRight(4) & " " & _
                                     drItem.Item("sys_id") & vbCrLf)
                Next

                outString.Append(vbCrLf)
            End If
        End If

        ' The grid, verify and response tables appear only with detail data and a non-empty ticket
        ' number and revision.
        If bShowDetailData Then
            If szTktNumber.Length > 0 And szTktRevision.Length > 0 Then
                '-------------------------------------------------------------
                'Grid             Polygon   Show Add
                '===================================
                '0701010101       1         Y    N
                If (m_DT_Ticket_Polygons IsNot Nothing) Then
                    If m_DT_Ticket_Polygons.Rows.Count > 0 Then
                        'polygons table header
                        outString.Append("Grid             Polygon   Show Add" & vbCrLf)
                        'polygons table header line
                        outString.Append("===================================" & vbCrLf)

                        For Each dr In m_DT_Ticket_Polygons.Rows
                            ' The grid name is padded to 16 characters. The Add column is taken
                            ' from the add_operator column of the grid row.
                            outString.Append(CStr(dr.Item("name")).PadRight(16) & " " & _
                                             dr.Item("polygon").ToString().PadRight(9) & " " & _
                                             IIf(dr.Item("show"), "Y", "N") & "    " & _
                                             IIf(dr.Item("add_operator"), "Y", "N") & vbCrLf)
                        Next

                        outString.Append(vbCrLf)

                    End If
                End If
                '-------------------------------------------------------------

                'verified tkts
                '------------------------------------------------------------------
                'Verified Ticket Rev Type Account
                '==================================================
                '06/25/2004 05:00:00 PM 0628292346 01  Y  ACCOUNT
                If (m_DT_Ticket_Verifies IsNot Nothing) Then
                    If m_DT_Ticket_Verifies.Rows.Count > 0 Then
                        'verifies table header
                        outString.Append("Verified Ticket Rev Type Account" & vbCrLf)
                        'verifies table header line
                        outString.Append("==================================================" & vbCrLf)

                        For Each dr In m_DT_Ticket_Verifies.Rows
                            ' The Boolean type column prints as " Y " or " N ".
                            outString.Append(Format(dr.Item("verified"), "MM/dd/yyyy hh:mm:ss tt") & " " & _
                                             dr.Item("ticket").ToString().PadRight(10) & " " & _
                                             dr.Item("revision").ToString().PadRight(3) & " " & _
                                             IIf(dr.Item("type"), " Y ", " N ") & " " & _
                                             dr.Item("account") & vbCrLf)
                        Next

                        outString.Append(vbCrLf)

                    End If
                End If
                '----------------------------------------------
                'Member        Resp  Rev  Responded               Response By            SysID
                '=============================================================================
                'MEMBERCODE    10    4    11/01/2001 03:01:09 PM  RESPONDER NAME         819

                'Response   Description
                '------------------------------------------------------------------------------
                'AW         Awaiting Response
                'CL         Caller To Clear Area

                If (m_DT_Ticket_Responses IsNot Nothing) Then
                    If m_DT_Ticket_Responses.Rows.Count > 0 Then
                        'responses table header
                        outString.Append("Member        Resp  Rev  Responded               Response By            SysID")
                        outString.Append(vbCrLf)
                        'responses table header line
                        outString.Append("=============================================================================")
                        outString.Append(vbCrLf)

                        For Each dr In m_DT_Ticket_Responses.Rows
                            ' response must not be DBNull, because it is assigned straight to a
                            ' String.
                            Dim rt As String = dr.Item("response")

                            outString.Append(CStr(dr.Item("code")).PadRight(14))
                            outString.Append(rt.PadRight(6))
                            ' A missing revision writes five spaces, the same width as the padded
                            ' value, so later columns stay aligned.
                            If Not IsDBNull(dr.Item("revision")) Then
                                outString.AppendFormat("{0,-5:G}", dr.Item("revision"))
                            Else
                                outString.Append("     ")
                            End If

                            ' responded is converted to a Date without a null check, so every
                            ' response row must have it.
                            Dim dt As Date = dr.Item("responded")
                            outString.Append(dt.ToString("MM/dd/yyyy hh:mm:ss tt"))
                            outString.Append("  ")
                            ' 22 padded characters plus three spaces equal the 25 blanks written
                            ' when response_by is DBNull.
                            If Not IsDBNull(dr.Item("response_by")) Then
                                outString.AppendFormat("{0,-22:G}", dr.Item("response_by"))
                                outString.Append("   ")
                            Else
                                outString.Append("                         ")
                            End If
                            outString.Append(CStr(dr.Item("sys_id")))
                            outString.Append(vbCrLf)
                        Next

                        outString.Append(vbCrLf)

                        'now dump the code legend
                        outString.Append("              Response   Description")
                        outString.Append(vbCrLf)
                        'responses table header line
                        outString.Append("              ===============================================================")
                        outString.Append(vbCrLf)

                        Dim ico As CResponseType

                        ' The legend is written only when at least one response row exists, and it
                        ' lists only the response types marked as allowed in theAppData.
                        For Each ico In theAppData.m_RESPONSE_TYPES
                            If ico.m_bAllowed Then
                                outString.AppendFormat("              {0,-10:G} {1}{2}", ico.m_szAbbrev, ico.m_szDescription, vbCrLf)
                            End If
                        Next

                        outString.Append(vbCrLf)
                        outString.Append(vbCrLf)

                    End If
                End If

            End If

        End If


        ' The finished report is built only in this builder, so the returned string holds every
        ' section written above.
        Return outString.ToString()

    End Function

End Class
