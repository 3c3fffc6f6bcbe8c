' Renders one ticket as fixed-width plain text built up in a StringBuilder. The data comes from
' the class's shared DataTables. It reads the single header row of m_DT_Ticket and emits, in
' order, the header line, caller block, site block, grid names from m_DT_Ticket_Polygons, GPS and
' best-fit corners, the flags line, and the wrapped location, extent, remarks and member text.
' When the flags ask for them, it then appends comments and tables of members, deliveries,
' polygons and responses. The ticket tables must already be filled by the rest of the class before
' the call, and the text fields come from its GetTicket* and HELPER_* methods and
' HelperFunc.WordWrap.
Imports System.Data
Imports System.Text
Imports Microsoft.VisualBasic


Partial Public Class CTicketData

#Region "Public Members"


#End Region

#Region "JULIE_FMT_0 Format"

    ''' <summary>
    ''' Returns the finished text. bShowDetailData adds the comments, member, polygon and response
    ''' sections, and either flag adds the delivery section. m_DT_Ticket must hold at least one row,
    ''' or Rows(0) throws.
    ''' </summary>
    Private Function GetFormattedTicket_JULIE_FMT_0(ByRef theAppData As AppData, _
                                                    ByVal bShowDetailData As Boolean, _
                                                    ByVal bShowDeliveries As Boolean) As String

        Dim dr As DataRow
        Dim bShowPolygon As Boolean
        Dim sTicketID, sRevision, sAccount, sExtent As String
        Dim sChannel As String
        Dim sHeader, sType As String
        Dim sWorkDate As Date
        Dim bJointMeet As Boolean
        Dim sJointMeet As String
        ' Starts as the raw priority code and is later overwritten with its display text, so
        ' anything keyed on the code must run before that rewrite.
        Dim iPriority As String                 'Priority
        Dim sCategory As String                 'work request category
        Dim sWorkType As String                 'Type of work
        Dim dStarted As Date
        Dim dCompleted, dExpires As Date
        Dim dblFile_Y1, dblFile_X1 As Double
        Dim dblFile_Y2, dblFile_X2, dblFile_Y3 As Double
        Dim dblFile_X3, dblFile_Y4, dblFile_X4 As Double
        Dim sFirm, sCaller As String
        Dim sAddress1, sAddress2 As String
        Dim sCity, sState, sPostalCode As String
        Dim sWorkPhone, sWorkExt, sWorkFax, sWorkFor As String
        Dim sContact, sContactPhone, sContactExt As String
        Dim dOriginalDate As Date
        Dim sOriginalTicket, sOriginalAccount As String
        Dim sOriginalChannel, sCounty, sPlace As String
        Dim sSubdivision, sPriority2, sRemarks As String

        Dim sJulieMessage As String
        Dim sBestTime, sResult As String
        Dim sMemberSoloType As String
        Dim sPremark, sBoring, sDepth7ft, sRequestNumber As String
        Dim sEmail As String
        Dim iCounter As Integer                 'Counter variable
        Dim iickedCounter As Integer            'Column counter
        Dim bPolyShowFlag As Boolean            'Show polygons column?
        Dim dr_poly As DataRow

        'Create stringbuilder
        Dim sb As New System.Text.StringBuilder(4096)
        'Ticket data
        dr = m_DT_Ticket.Rows(0)

        ' These casts have no DBNull check, so each of these columns must be non-null; CType of
        ' DBNull to String or Date throws InvalidCastException.
        sTicketID = CType(dr("ticket"), String)
        sRevision = CType(dr("revision"), String)
        dCompleted = CType(dr("completed"), Date)
        sHeader = CType(dr("header"), String)
        bJointMeet = CType(dr("meet"), Boolean)
        sCategory = CType(dr("category"), String)
        sRequestNumber = CType(dr("lookup"), String)
        sWorkDate = CType(dr("work_date"), Date)
        dStarted = CType(dr("started"), Date)
        dExpires = CType(dr("expires"), Date)
        sAccount = CType(dr("account"), String)
        sChannel = CType(dr("channel"), String)
        sOriginalTicket = CType(dr("original_ticket"), String)
        sOriginalAccount = CType(dr("original_account"), String)
        sOriginalChannel = CType(dr("original_channel"), String)
        dOriginalDate = CType(dr("original_date"), Date)
        sCounty = CType(dr("county"), String)
        sPlace = CType(dr("place"), String)
        sSubdivision = CType(dr("subdivision"), String)
        sWorkType = CType(dr("work_type"), String)
        sExtent = CType(dr("extent"), String)
        sWorkFor = CType(dr("done_for"), String)
        sFirm = CType(dr("name"), String)
        sCaller = CType(dr("caller"), String)
        sAddress1 = CType(dr("address1"), String)
        sAddress2 = CType(dr("address2"), String)
        sCity = CType(dr("city"), String)
        sState = CType(dr("cstate"), String)
        sPostalCode = CType(dr("zip"), String)
        sWorkPhone = CType(dr("phone"), String)
        sWorkExt = CType(dr("phone_ext"), String)
        sWorkFax = CType(dr("fax"), String)
        sContact = CType(dr("contact"), String)
        sContactPhone = CType(dr("contact_phone"), String)
        sContactExt = CType(dr("contact_phone_ext"), String)
        sBestTime = CType(dr("best_time"), String)
        sEmail = CType(dr("email"), String)

        ' Remarks may be null in the row, so they default to empty text and the Remarks line is
        ' still printed with no text after the label.
        sRemarks = String.Empty
        If IsDBNull(dr("remarks")) = False Then
            sRemarks = CType(dr("remarks"), String)
        End If

        ' Records whether the polygon table has a "show" column at all; the grid loop uses this to
        ' decide whether rows can be hidden.
        bShowPolygon = HELPER_HaveColumn(m_DT_Ticket_Polygons, "show")
        iPriority = CType(dr("priority"), String)
        sType = CType(dr("type"), String)
        'Get the ticket type Description
        sMemberSoloType = sType
        ' Picks the type word for the header. For ordinary categories it comes from the category,
        ' and an unlisted one gives empty text. LREQ tickets and any CNCL ticket use the type code
        ' instead. For example, category DAMG with type NEW gives "DAMAGE", category LREQ with
        ' type UPDT gives "EXTEND", and type 2NDR with header " B " gives "2NDR B".
        If sCategory <> "LREQ" AndAlso sType <> "CNCL" Then
            sMemberSoloType = String.Empty
            Select Case sCategory
                Case "DSGN"
                    sMemberSoloType = "DESIGN"
                Case "DAMG"
                    sMemberSoloType = "DAMAGE"
                Case "EXPS"
                    sMemberSoloType = "EXPOSED"
            End Select
        Else
            ' Type codes not listed here, such as NEW, are kept as the raw code.
            Select Case sMemberSoloType
                Case "CNCL"             'Cancel ticket?
                    sMemberSoloType = "CANCEL"
                Case "RXMT"
                    sMemberSoloType = "RETRAN"
                Case "UPDT"
                    sMemberSoloType = "EXTEND"
                Case "2NDR"
                    sMemberSoloType = ("2NDR " & sHeader.Trim).Trim
            End Select
        End If

        ' Maps the priority code to a rank of 0 to 2 for the Priority column. This has to run
        ' before the next Select rewrites iPriority, because after that rewrite the codes no
        ' longer match and every ticket would rank 2.
        Select Case iPriority
            Case "EMER", "RUSH", "DAMG"
                sPriority2 = "0"
            Case "SHRT"
                sPriority2 = "1"
            Case Else
                sPriority2 = "2"
        End Select

        ' Codes not listed, such as DAMG, stay as the raw code in the header.
        Select Case iPriority
            Case "NORM"
                iPriority = "NORMAL NOTICE"
            Case "EMER"
                iPriority = "EMERGENCY NOW"
            Case "RUSH"
                iPriority = "EMERGENCY RUSH"
            Case "SHRT"
                iPriority = "EMERGENCY SHORT"
        End Select

        ' The leading space lets the word sit after the previous field. When there is no meet this
        ' is empty, and the header's trailing separator is removed by the Trim when the header is
        ' appended.
        sJointMeet = CType(IIf(CType(dr("meet"), Boolean) = True, " MEET", String.Empty), String)

        ' Design, damage and exposed headers leave out the priority. Every other category prints
        ' both the type word and the priority text. An empty field in the middle leaves a double
        ' space, because Trim only removes spaces at the ends.
        Select Case sCategory      '.Text.ToUpper
            Case "DSGN"
                sJulieMessage = String.Format("MBRCDE 00001 JULIEa {0} {1}-{2} {3} {4}", dCompleted.ToString("MM/dd/yy HH:mm:ss"), sTicketID, sRevision, "DESIGN", sJointMeet)
            Case "DAMG"
                sJulieMessage = String.Format("MBRCDE 00001 JULIEa {0} {1}-{2} {3} {4}", dCompleted.ToString("MM/dd/yy HH:mm:ss"), sTicketID, sRevision, "DAMAGE", sJointMeet)
            Case "EXPS"
                sJulieMessage = String.Format("MBRCDE 00001 JULIEa {0} {1}-{2} {3} {4}", dCompleted.ToString("MM/dd/yy HH:mm:ss"), sTicketID, sRevision, "EXPOSED", sJointMeet)
            Case Else
                sJulieMessage = String.Format("MBRCDE 00001 JULIEa {0} {1}-{2} {3} {4} {5}", _
                                              dCompleted.ToString("MM/dd/yy HH:mm:ss"), _
                                              sTicketID, _
                                              sRevision, _
                                              sMemberSoloType, _
                                              iPriority, _
                                              sJointMeet)
        End Select

        ' A blank line separates the header from the field block.
        sb.Append(sJulieMessage.Trim)
        sb.Append(vbNewLine)
        sb.Append(vbNewLine)
        ' {0,-13} left-justifies and pads to 13 characters. A longer value is not cut, so it
        ' pushes the rest of the line to the right.
        sb.AppendFormat("Dig No : {0,-13:G} Rev : {1,-16:G} Digstart: {2}" & vbNewLine, sTicketID, sRevision, sWorkDate.ToString("MM/dd/yy HH:mm"))
        sb.AppendFormat("Chan   : {0,-12:G} Oper : {1}" & vbNewLine, sChannel, sAccount)
        ' Priority prints the numeric rank from sPriority2, not the text placed in the header.
        sb.AppendFormat("Rcvd   : {0,-22:G} Priority: {1,-3:G} Expires : {2}" & vbNewLine, dCompleted.ToString("MM/dd/yy HH:mm"), sPriority2, dExpires.ToString("MM/dd/yy HH:mm"))
        ' This line is left open so that tickets other than NEW can add the original channel and
        ' operator before the line break below.
        sb.AppendFormat("Org Dig: {0,-13:G} Rcvd: {1}", sOriginalTicket, dOriginalDate.ToString("MM/dd/yy HH:mm"))
        If sType <> "NEW" Then
            sb.AppendFormat("  Chan: {0}  Oper: {1}", sOriginalChannel, sOriginalAccount)
        End If

        sb.Append(vbNewLine)
        sb.Append(vbNewLine)
        sb.AppendFormat("Firm   : {0,-32:G} Caller: {1}" & vbNewLine, sFirm, sCaller)
        sb.AppendFormat("CoAddr1: {0}" & vbNewLine, sAddress1)

        ' The second address line is printed only when it has text; the first line always prints.
        If sAddress2.Length > 0 Then
            sb.AppendFormat("CoAddr2: {0}" & vbNewLine, sAddress2)
        End If

        ' City and state are joined before padding, so the 32-character column holds "City, ST" as
        ' a whole.
        sb.AppendFormat("City,St: {0,-32:G} Zip   : {1}" & vbNewLine, sCity & ", " & sState, HELPER_FormatZip(sPostalCode))
        sb.AppendFormat("Phone  : {0,-32:G} Ext   : {1,-8:G} Fax: {2}" & vbNewLine, HELPER_FormatPhone(sWorkPhone), sWorkExt, _
                        HELPER_FormatPhone(sWorkFax))


        sb.AppendFormat("Call Bk: {0,-29:G} Done For : {1}" & vbNewLine, sBestTime, sWorkFor)
        ' The contact line also stays open so an extension can be added only when one exists.
        sb.AppendFormat("SiteCnt: {0,-32:G} Phone : {1,-13:G}", sContact, HELPER_FormatPhone(sContactPhone))
        If sContactExt.Length > 0 Then
            sb.AppendFormat(" Ext: {0}", sContactExt)
        End If

        sb.Append(vbNewLine)

        ' Email prints only when an "@" appears after at least one character. A value starting
        ' with "@", or with none, is skipped.
        If sEmail.IndexOf("@") > 0 Then
            sb.AppendFormat("Email  : {0}" & vbNewLine, sEmail)
        End If

        ' The permit number is optional. Null or blank values print no Permit# line.
        Dim strPermitNumber As String = String.Empty
        If IsDBNull(dr("permit_no")) = False Then
            strPermitNumber = CType(dr("permit_no"), String).Trim
        End If
        If strPermitNumber.Length > 0 Then
            sb.AppendFormat("Permit#: {0}" & vbNewLine, strPermitNumber)
        End If

        sb.Append(vbNewLine)

        sb.AppendFormat("County : {0,-16:G} Place: {1}" & vbNewLine, sCounty, sPlace)

        ' Trimming drops the joining space when either the address range or the street is empty.
        Dim ticketAddress As String = String.Format("{0} {1}", GetTicketAddressRange, GetTicketStreet).Trim

        sb.AppendFormat("Address: {0}" & vbNewLine, ticketAddress)
        sb.AppendFormat("Subdiv : {0,-40:G} Cross: {1}" & vbNewLine, sSubdivision, GetTicketCross1())

        sb.Append(vbNewLine)

        ' Grid names print four per line. Each name is padded to 12 characters plus a space, and
        ' continuation lines start with "       : ". For example, six visible grids give four on
        ' the first line and two on the next.
        sb.Append("Grids  : ")
        iickedCounter = 1
        iCounter = 0                            'Set it to zero...

        ' Without a "show" column every polygon row is listed. With one, hidden rows are skipped
        ' and do not count toward the four per line.
        For Each dr_poly In m_DT_Ticket_Polygons.Rows
            'Do we have the show column.
            If bShowPolygon = True Then
                bPolyShowFlag = CType(dr_poly("show"), Boolean)
            Else
                bPolyShowFlag = True          'Set it to true since we don't have it.
            End If

            If bPolyShowFlag = True Then

                ' The counter resets just before the fifth name rather than after the fourth, so
                ' exactly four grids leave no empty continuation line.
                If iCounter = 4 Then
                    sb.Append(vbNewLine)
                    sb.Append("       : ")
                    iCounter = 0                'Reset it back to zero....
                End If

                sb.AppendFormat("{0,-12:G}", CType(dr_poly("name"), String))
                sb.Append(" ")

                iCounter = iCounter + 1
            End If


        Next

        ' If no grid is visible, the "Grids  : " label still prints with nothing after it.
        sb.Append(vbNewLine)
        sb.Append(vbNewLine)
        Dim sLatitude As String = String.Empty
        Dim sLongitude As String = String.Empty

        If IsDBNull(dr("latitude")) = False Then
            sLatitude = CType(dr("latitude"), String).Trim
        End If

        If IsDBNull(dr("longitude")) = False Then
            sLongitude = CType(dr("longitude"), String).Trim
        End If

        ' The GPS line depends only on latitude; a missing longitude prints as empty after the
        ' slash.
        If sLatitude.Length > 0 Then
            sb.AppendFormat("CallGPS: {0}/{1}" & vbNewLine, sLatitude, sLongitude)
        End If

        dblFile_Y1 = CType(dr("bestfit_y1"), Double)
        dblFile_X1 = CType(dr("bestfit_x1"), Double)
        dblFile_Y2 = CType(dr("bestfit_y2"), Double)
        dblFile_X2 = CType(dr("bestfit_x2"), Double)
        dblFile_Y3 = CType(dr("bestfit_y3"), Double)
        dblFile_X3 = CType(dr("bestfit_x3"), Double)
        dblFile_Y4 = CType(dr("bestfit_y4"), Double)
        dblFile_X4 = CType(dr("bestfit_x4"), Double)


        ' Corners print only when X1 is below 0.01 and Y1 is above 0.01, so an all-zero box is
        ' skipped. The corners print as 1,2 on the first line and 4,3 on the second, giving the
        ' four points in the order listed.
        If dblFile_X1 < 0.01 And dblFile_Y1 > 0.01 Then     'we do have the bestfit XY's
            sb.AppendFormat("BestFit: {0}/{1} {2}/{3}" & vbNewLine, dblFile_Y1.ToString("###.#####0"), dblFile_X1.ToString("###.#####0"), _
                            dblFile_Y2.ToString("###.#####0"), dblFile_X2.ToString("###.#####0"))
            sb.AppendFormat("       : {0}/{1} {2}/{3}" & vbNewLine, dblFile_Y4.ToString("###.#####0"), dblFile_X4.ToString("###.#####0"), _
                            dblFile_Y3.ToString("###.#####0"), dblFile_X3.ToString("###.#####0"))
        End If

        ' premarked must be non-null here, and is shown as YES or NO.
        sPremark = CType(IIf(CType(dr("premarked"), Boolean) = True, "YES", "NO"), String)
        ' A null depth counts as "U" and prints UNSURE. Any other code passes through unchanged.
        sDepth7ft = "U"
        If IsDBNull(dr("depth_7ft")) = False Then
            sDepth7ft = CType(dr("depth_7ft"), String).Trim
        End If

        Select Case sDepth7ft
            Case "Y"
                sDepth7ft = "YES"
            Case "N"
                sDepth7ft = "NO"
            Case "U"
                sDepth7ft = "UNSURE"
        End Select
        ' A null boring value counts as "NO". Unlike depth, this value is not trimmed, so a padded
        ' "Y " would print as-is.
        sBoring = "NO"
        If IsDBNull(dr("boring")) = False Then
            sBoring = CType(dr("boring"), String)
        End If
        Select Case sBoring
            Case "Y"
                sBoring = "YES"
            Case "N"
                sBoring = "NO"
        End Select

        sb.AppendFormat("PreMark: {0,-9:G} Directional Boring: {1,-7:G} Depth>7Ft: {2}" & vbNewLine, sPremark, sBoring, sDepth7ft)
        '******** Location ***************
        Dim strJointMeetNumber As String
        ' For a joint meet a banner replaces the label line. The location then prints under a
        ' blank label, and only when it has text.
        If bJointMeet = True Then
            sb.Append("Locatn  :                      *** JOINT MEET ***")
            sb.Append(vbNewLine)

            strJointMeetNumber = GetTicketLocation()
            If strJointMeetNumber.Length > 0 Then
                ' GetTicketLocation is called a second time here, so both calls must return the
                ' same text.
                sResult = String.Format("        : {0}", GetTicketLocation())
                ' The wrap width of 70 includes the 10-character label. Continuation lines get a
                ' blank label of the same width so the text stays aligned under the first line.
                sResult = HelperFunc.WordWrap(70, sResult)
                If sResult.IndexOf(vbNewLine) > 0 Then
                    sResult = sResult.Replace(vbNewLine, vbNewLine & "        : ")
                End If
                sb.Append(sResult)
                sb.Append(vbNewLine)
            End If
        Else
            ' Without a meet, the location line always prints, even when the location is empty.
            sResult = String.Format("Locatn  : {0}", GetTicketLocation())
            sResult = HelperFunc.WordWrap(70, sResult)
            If sResult.IndexOf(vbNewLine) > 0 Then
                sResult = sResult.Replace(vbNewLine, vbNewLine & "        : ")
            End If
            sb.Append(sResult)
            sb.Append(vbNewLine)
        End If
        sb.AppendFormat("WrkType: {0}" & vbNewLine, sWorkType)
        sJulieMessage = ""
        ' Line breaks are normalized before wrapping. CRLF pairs are removed outright, lone CRs
        ' are dropped, and lone LFs become CRLF. For example, "A\r\nB" becomes "AB", while "A\nB"
        ' stays on two lines.
        sJulieMessage = sExtent
        sJulieMessage = sJulieMessage.Replace(vbNewLine, "").Replace(vbCr, "")
        sJulieMessage = sJulieMessage.Replace(vbLf, vbNewLine)
        sJulieMessage = String.Format("Extent : {0}", sJulieMessage)
        ' Extent and remarks wrap at 71 characters. Continuation lines start with a seven-space
        ' blank label.
        sJulieMessage = HelperFunc.WordWrap(71, sJulieMessage)
        If sJulieMessage.IndexOf(vbNewLine) > 0 Then
            sJulieMessage = sJulieMessage.Replace(vbNewLine, vbNewLine & "       : ")
        End If
        sb.Append(sJulieMessage)
        sb.Append(vbNewLine)

        sJulieMessage = ""
        sJulieMessage = sRemarks
        ' Remarks get the same line-break normalization and wrapping as the extent.
        sJulieMessage = sJulieMessage.Replace(vbNewLine, "").Replace(vbCr, "")
        sJulieMessage = sJulieMessage.Replace(vbLf, vbNewLine)
        sJulieMessage = String.Format("Remarks: {0}", sJulieMessage)
        sJulieMessage = HelperFunc.WordWrap(71, sJulieMessage)
        If sJulieMessage.IndexOf(vbNewLine) > 0 Then
            sJulieMessage = sJulieMessage.Replace(vbNewLine, vbNewLine & "       : ")
        End If
        sb.Append(sJulieMessage)
        sb.Append(vbNewLine)

        sb.Append(vbNewLine)

        ' Member codes wrap at 72 characters, and each continuation line repeats the "Members: "
        ' label instead of a blank one.
        sJulieMessage = String.Format("Members: {0}", GetTicketMemberList(True))
        sJulieMessage = HelperFunc.WordWrap(72, sJulieMessage)
        If sJulieMessage.IndexOf(vbNewLine) > 0 Then
            sJulieMessage = sJulieMessage.Replace(vbNewLine, vbNewLine & "Members: ")
        End If
        sb.Append(sJulieMessage)
        sb.Append(vbNewLine)

        'IF we are showing details the add cr lr

        If bShowDetailData = True Or bShowDeliveries = True Then
            ' Two blank lines separate the notice from whichever optional sections follow.
            sb.Append(vbNewLine)
            sb.Append(vbNewLine)
        End If

        If bShowDetailData = True Then

            sResult = ""
            If IsDBNull(dr("comments")) = False Then
                sResult = CType(dr("comments"), String)
            End If
            ' Comments are wrapped only when longer than 60 characters. The replace still prefixes
            ' any line breaks already in the text, so multi-line short comments stay aligned.
            If sResult.Length > 60 Then
                sResult = HelperFunc.WordWrap(60, sResult)
            End If
            sb.AppendFormat("Comments: {0}", sResult.Replace(vbNewLine, vbNewLine & "        : ")) 'This should be ok since it will only show once...
            sb.Append(vbNewLine)
            sb.Append(vbNewLine)

            ' Each member row uses fixed columns: the code padded to 10, the name cut to 25, then
            ' Y/N flags and add/remove pairs. Codes longer than 10 characters are not cut, so they
            ' shift the row.
            If m_DT_Ticket_Members.Rows.Count > 0 Then

                sb.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Opr Sty Ctr")
                sb.Append(vbNewLine)
                sb.Append("========================================================================")
                sb.Append(vbNewLine)

                Dim dr1 As DataRow
                For Each dr1 In m_DT_Ticket_Members.Rows
                    sResult = CType(dr1("name"), String)
                    If sResult.Length > 25 Then
                        sResult = sResult.Substring(0, 25)
                    End If
                    sb.Append(CType(dr1("code"), String).PadRight(10))
                    sb.Append(" ")
                    sb.Append(sResult.PadRight(25))
                    sb.Append(" ")
                    ' Act is the inverse of rem_inactive, so a removed-as-inactive member shows N.
                    sb.Append(CType(IIf(CType(dr1("rem_inactive"), Boolean) = True, "N", "Y"), String))
                    sb.Append("   ")
                    sb.Append(CType(IIf(CType(dr1("show"), Boolean) = True, "Y", "N"), String))
                    sb.Append("   ")
                    sb.Append(CType(IIf(CType(dr1("deliver"), Boolean) = True, "Y", "N"), String))
                    sb.Append("   ")
                    ' Each pair prints A when the member was added and R when it was removed, with
                    ' a space in either slot when that flag is false. Both flags together print
                    ' "AR".
                    sb.Append(CType(IIf(CType(dr1("add_county"), Boolean) = True, "A", " "), String))
                    sb.Append(CType(IIf(CType(dr1("rem_county"), Boolean) = True, "R", " "), String))
                    sb.Append("  ")
                    sb.Append(CType(IIf(CType(dr1("add_place"), Boolean) = True, "A", " "), String))
                    sb.Append(CType(IIf(CType(dr1("rem_place"), Boolean) = True, "R", " "), String))
                    sb.Append("  ")
                    sb.Append(CType(IIf(CType(dr1("add_polygon"), Boolean) = True, "A", " "), String))
                    sb.Append(CType(IIf(CType(dr1("rem_polygon"), Boolean) = True, "R", " "), String))
                    sb.Append("  ")
                    sb.Append(CType(IIf(CType(dr1("add_operator"), Boolean) = True, "A", " "), String))
                    sb.Append(CType(IIf(CType(dr1("rem_operator"), Boolean) = True, "R", " "), String))
                    sb.Append("  ")
                    sb.Append(CType(IIf(CType(dr1("add_strategy"), Boolean) = True, "A", " "), String))
                    sb.Append(CType(IIf(CType(dr1("rem_strategy"), Boolean) = True, "R", " "), String))
                    sb.Append("  ")
                    ' Contractor has only a removal flag, so this column is a single character.
                    sb.Append(CType(IIf(CType(dr1("rem_contractor"), Boolean) = True, "R", " "), String))

                    sb.Append("   ")
                    sb.Append(vbNewLine)
                Next

                sb.Append(vbNewLine)
                sb.Append(vbNewLine)
            End If         'members populated?
        End If             'Show detail data?

        'ShowDeliveries
        If bShowDeliveries = True Or bShowDetailData = True Then
            'See if we have delivery information.
            If Not m_DT_Ticket_Deliveries Is Nothing Then

                ' A Nothing deliveries table is tolerated and simply prints no section. Names are
                ' cut to 30 characters, and delivery times use a 12-hour clock with AM/PM.
                If m_DT_Ticket_Deliveries.Rows.Count > 0 Then
                    sb.Append("Member     Name                           Delivered              Seq#  Type SID")
                    sb.Append(vbNewLine)
                    sb.Append("===============================================================================")
                    sb.Append(vbNewLine)

                    Dim dr2 As DataRow
                    Dim dDeliveryDate As Date
                    For Each dr2 In m_DT_Ticket_Deliveries.Rows
                        sResult = CType(dr2("name"), String)
                        If sResult.Length > 30 Then
                            sResult = sResult.Substring(0, 30)
                        End If
                        sb.Append(CType(dr2("code"), String).PadRight(10))
                        sb.Append(" ")
                        sb.Append(sResult.PadRight(30))
                        sb.Append(" ")
                        dDeliveryDate = CType(dr2("delivered"), Date)
                        sb.Append(dDeliveryDate.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sb.Append(" ")
                        ' sequence, destination_type and sys_id are cast to String with no null
                        ' check, so they must be set on every delivery row.
                        sb.Append(CType(dr2("sequence"), String).PadRight(5))
                        sb.Append(" ")
                        sb.Append(CType(dr2("destination_type"), String).PadRight(4))
                        sb.Append("  ")
                        sb.Append(CType(dr2("sys_id"), String))
                        sb.Append(vbNewLine)
                    Next

                    sb.Append(vbNewLine)

                End If
            End If
        End If


        If bShowDetailData = True Then
            ' This table lists every polygon, including those hidden from the Grids line. It reads
            ' the "show" column directly, so it needs that column even though the grid loop allows
            ' it to be missing.
            If Not m_DT_Ticket_Polygons Is Nothing Then
                If m_DT_Ticket_Polygons.Rows.Count > 0 Then
                    sb.Append("Grid             Polygon  Show  Add")
                    sb.Append(vbNewLine)
                    sb.Append("===================================")
                    sb.Append(vbNewLine)
                    Dim dr3 As DataRow

                    For Each dr3 In m_DT_Ticket_Polygons.Rows
                        sb.Append(CType(dr3("name"), String).PadRight(16))
                        sb.Append(" ")
                        ' The polygon number is cast to Integer before padding, so this column
                        ' must hold a whole number.
                        sb.Append(CType(dr3("polygon"), Integer).ToString.PadRight(9))
                        sb.Append(" ")
                        sb.Append(CType(IIf(CType(dr3("show"), Boolean) = True, "Y", "N"), String))
                        sb.Append("    ")
                        sb.Append(CType(IIf(CType(dr3("add_operator"), Boolean) = True, "Y", "N"), String))
                        sb.Append(vbNewLine)
                    Next
                    sb.Append(vbNewLine)
                End If
            End If

            'ticket responses

            If Not m_DT_Ticket_Responses Is Nothing Then
                ' Responses are listed only in detail mode. responded must be non-null, while
                ' scheduled is optional.
                If m_DT_Ticket_Responses.Rows.Count > 0 Then
                    sb.Append("Member        Response   Responded               Scheduled              SysID")
                    sb.Append(vbNewLine)
                    sb.Append("=============================================================================")
                    sb.Append(vbNewLine)
                    Dim dr4 As DataRow
                    For Each dr4 In m_DT_Ticket_Responses.Rows
                        sb.Append(CType(dr4("code"), String).PadRight(14))
                        sb.Append(CType(dr4("response"), String).PadRight(11))
                        sb.Append(CType(dr4("responded"), Date).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sb.Append("  ")
                        If IsDBNull(dr4("scheduled")) = False Then
                            sb.Append(CType(dr4("scheduled"), Date).ToString("MM/dd/yyyy hh:mm:ss tt"))
                            sb.Append("   ")
                        Else
                            ' The 25 spaces match a 22-character "MM/dd/yyyy hh:mm:ss tt" date
                            ' plus its 3-space gap, so SysID stays in the same column when there
                            ' is no scheduled time.
                            sb.Append("                         ")
                        End If
                        sb.Append(CType(dr4("sys_id"), String))
                        sb.Append(vbNewLine)
                    Next
                    sb.Append(vbNewLine)
                End If
            End If

        End If


        ' The text ends with whatever blank lines the last printed section added. In the plainest
        ' case that is just the line break after the Members line.
        Return sb.ToString

    End Function

#End Region

End Class
