' Builds the plain-text form of one ticket in the North Carolina One Call layout and returns it as
' a single string of CRLF-terminated lines. GetFormattedTicket_NCOC reads the ticket-level fields
' from the first row of m_DT_Ticket. It then walks the class's member, polygon, delivery, update,
' verify, appointment and response tables to add list and table sections. The grids line and
' members line always read m_DT_Ticket_Polygons and m_DT_Ticket_Members, so both must be loaded
' before the call. bShowDetailData adds comments and the detail tables, and bShowDeliveries alone
' adds only the delivery table.
Imports System.Data.SqlTypes
Imports System.Text
Imports System.Data.SqlClient
Imports Microsoft.Win32

Partial Public Class CTicketData

    ''' <summary>
    ''' Sections are written in a fixed order into one StringBuilder. Optional lines are skipped
    ''' when their source text is empty after trimming, so the report's line count varies from
    ''' ticket to ticket. Fields passed straight to CType, rather than checked with IsDBNull first,
    ''' must not be DBNull, or the cast throws.
    ''' </summary>
    Private Function GetFormattedTicket_NCOC(ByRef theAppData As AppData, ByVal bShowDetailData As Boolean, ByVal bShowDeliveries As Boolean) As String
        ' The ticket table must hold at least one row, or this indexer throws. Row is reused later
        ' as the loop variable for the detail tables, so every ticket-level read has to stay above
        ' the member detail loop.
        Dim Row As DataRow = m_DT_Ticket.Rows(0)
        Dim RowMem As DataRow
        Dim RowPoly As DataRow
        Dim sVal As String
        Dim sValA As String
        Dim sValB As String
        Dim sValAll As String
        Dim dtSubmitted As Date
        Dim dtOriginalDate As Date
        Dim dtStarted As Date
        Dim dtWork As Date
        Dim dtDelivery As Date
        Dim nCount As Integer

        Dim bBlasting As Boolean
        Dim bBoring As Boolean
        Dim bRailroad As Boolean
        Dim bEmergency As Boolean
        Dim sWB As StringBuilder = New StringBuilder(4096)
        Dim sWB_Mems As StringBuilder
        Dim sTicket As String
        ' Sets how many grid names go on each "Grids   : " line.
        Const nColumnCount As Integer = 4
        Dim nColumn As Integer

        ' The completed time serves twice: on the first routing line with seconds, and later on
        ' the "Submitted date" line without them.
        dtSubmitted = CType(Row("completed"), Date)

        ' Joins ticket and revision with a dash, for example ticket 123 and revision 2 give
        ' "123-2".
        sTicket = String.Format("{0}-{1}", Row("ticket"), Row("revision"))

        ' The first line uses a 24-hour clock with two-digit year, for example "09/03/08
        ' 14:05:00", followed by the ticket-revision, type, priority and lookup separated by
        ' single spaces.
        sWB.AppendFormat("MBRCDE 00001 NCOCa {0} {1} {2} {3} {4}", dtSubmitted.ToString("MM/dd/yy HH:mm:ss"), sTicket, Row("type"), Row("priority"), Row("lookup"))
        sWB.Append(vbCrLf)
        sWB.Append(vbCrLf)

        sWB.Append("North Carolina One Call")
        sWB.Append(vbCrLf)
        sWB.Append(vbCrLf)

        ' The header is optional: it is skipped when it is DBNull or blank after trimming, and
        ' otherwise followed by one blank line.
        If Not IsDBNull(Row("header")) Then
            sVal = CType(Row("header"), String).Trim
            If sVal.Length > 0 Then
                sWB.Append(sVal)
                sWB.Append(vbCrLf)
                sWB.Append(vbCrLf)
            End If
        End If

        bEmergency = CType(Row("emergency"), Boolean)

        dtStarted = CType(Row("started"), Date)

        ' {3,-20:G} left-aligns the account in a 20-character field, so "ABC" is followed by 17
        ' spaces before "Chan:". Longer accounts are not cut and push the rest of the line right.
        sWB.AppendFormat("Ticket : {0} Date: {1} Time: {2} Oper: {3,-20:G} Chan:{4}", Row("ticket"), dtStarted.ToString("MM/dd/yy"), dtStarted.ToString("HH:mm"), Row("account"), Row("channel"))
        sWB.Append(vbCrLf)

        ' The original date and account belong to the ticket this one was revised from, and they
        ' are printed with the same column layout as the line above.
        dtOriginalDate = CType(Row("original_date"), Date)

        'Old Tkt:        Date:         Time:       Oper:                  Rev :
        sWB.AppendFormat("Old Tkt: {0} Date: {1} Time: {2} Oper: {3,-20:G} Rev :{4}", Row("original_ticket"), dtOriginalDate.ToString("MM/dd/yy"), dtOriginalDate.ToString("HH:mm"), Row("original_account"), Row("revision"))
        sWB.Append(vbCrLf)
        sWB.Append(vbCrLf)

        'State: SC   Cnty: SPARTANBURG Place:                    In/Out: 
        sWB.AppendFormat("State: {0} Cnty: {1} Place: {2} In/Out: {3}", Row("state"), Row("county"), Row("place"), Row("inside_outside"))
        sWB.Append(vbCrLf)
        sWB.AppendFormat("Subdivision: {0}", Row("subdivision"))
        sWB.Append(vbCrLf)
        sWB.Append(vbCrLf)

        'st_from_address st_to_address
        'street
        'cross1 
        'cross2

        sValA = CType(Row("st_from_address"), String)
        sValB = CType(Row("st_to_address"), String)
        ' A single address is printed once, and a range is printed as from-to. For example, 100
        ' and 100 give "100", while 100 and 120 give "100-120". The comparison is exact, so
        ' differing spaces count as different values.
        If sValA = sValB Then
            sValAll = sValA
        Else
            sValAll = String.Format("{0}-{1}", sValA, sValB)
        End If
        sWB.AppendFormat("Address : {0}", sValAll)
        sWB.Append(vbCrLf)
        sWB.AppendFormat("Street  : {0}", Row("street"))
        sWB.Append(vbCrLf)

        ' Cross 1 appears only when it has text after trimming.
        sValA = CType(Row("cross1"), String).Trim
        If sValA.Length > 0 Then
            sWB.AppendFormat("Cross 1 : {0}", sValA)
            sWB.Append(vbCrLf)
        End If

        sValB = CType(Row("cross2"), String).Trim
        ' This blank line is written whether or not either cross street is present, so a Cross 2
        ' line, when there is one, comes after an empty line.
        sWB.Append(vbCrLf)
        If sValB.Length > 0 Then
            sWB.AppendFormat("Cross 2 : {0}", sValB)
            sWB.Append(vbCrLf)
        End If

        'location       

        sVal = String.Format("Location: {0}", Row("location"))
        ' The labelled location text is passed to DOWRAP with width 70 and an empty third
        ' argument, and a lone ":" line closes the block.
        sWB.Append(DOWRAP(sVal, 70, ""))
        sWB.Append(vbCrLf)
        sWB.Append(":")
        sWB.Append(vbCrLf)

        'latitude longitude  
        'Latitude:  Longitude:

        sValA = CType(Row("latitude"), String).Trim
        sValB = CType(Row("longitude"), String).Trim
        ' Both coordinates are printed only when the trimmed latitude has more than one character.
        ' Longitude has no check of its own.
        If sValA.Length > 1 Then
            'Latitude: 35.07026  Longitude: -080.49805
            sWB.AppendFormat("Latitude: {0} Longitude: {1}", sValA, sValB)
            sWB.Append(vbCrLf)
        End If

        'Grids

        'Grids   : 3547DC1600 3547DC1601 3547DC1700 3547DC1701 3547DC1800 3547DC1801 3547DC1900 3547DC1901 3547DC1902 3547DC1903 
        '        : 3547DC2000 3547DC2001 3547DC2002 3547DC2003 3547DC2100 3547DC2101 3547DC2102 3547DC2103 3547DC2200 3547DC2201 

        nColumn = 1
        ' nCount counts names on the current grids line and is reset each time a new "Grids   : "
        ' line is started.
        nCount = 0
        sWB.Append("Grids   : ")
        For Each RowPoly In m_DT_Ticket_Polygons.Rows
            ' The line break happens before the fifth, ninth and later names, not after the
            ' fourth. Nine grids therefore give lines of 4, 4 and 1 names, and no polygons leaves
            ' a bare "Grids   : " prefix.
            If nCount = nColumnCount Then
                sWB.Append(vbCrLf)
                sWB.Append("Grids   : ")
                nCount = 0
            End If
            sValA = CType(RowPoly("name"), String)
            ' Each name is left-aligned to 13 characters, plus the following space, for a
            ' 14-character cell. Names longer than 13 characters widen their cell.
            sWB.AppendFormat("{0,-13:G}", sValA)
            sWB.Append(" ")
            nCount = nCount + 1
        Next

        sWB.Append(vbCrLf)
        sWB.Append(vbCrLf)
        'Work type:DAMAGE SURVEY / INVESTIGATION   
        sWB.AppendFormat("Work type:{0}", Row("work_type"))
        sWB.Append(vbCrLf)
        ' work_date supplies both the date and the HH:mm time on the next line. The two
        ' hours-notice values are printed as clock/business.
        dtWork = CType(Row("work_date"), Date)
        'Work date:09/05/08  Time: 11:00  Hours notice: 3/3  Priority: 1

        sWB.AppendFormat("Work date:{0}  Time: {1}  Hours notice: {2}/{3}  Priority: {4}", dtWork.ToString("MM/dd/yy"), dtWork.ToString("HH:mm"), Row("hours_notice_clock"), Row("hours_notice_business"), Row("priority"))
        sWB.Append(vbCrLf)

        'Ug/Oh/Both: Both Blasting: N  Boring: N  Railroad: N     Emergency: Y

        bBlasting = CType(Row("blasting"), Boolean)
        bRailroad = CType(Row("rr"), Boolean)
        bBoring = CType(Row("boring"), Boolean)
        ' Each Boolean flag is shown as Y or N. uob is printed as stored.
        sWB.AppendFormat("Ug/Oh/Both: {0}  Blasting: {1}  Boring: {2}  Railroad: {3}     Emergency: {4}", Row("uob"), IIf(bBlasting, "Y", "N"), IIf(bBoring, "Y", "N"), IIf(bRailroad, "Y", "N"), IIf(bEmergency, "Y", "N"))

        sWB.Append(vbCrLf)
        sWB.AppendFormat("Duration: {0}  Done for: {1}", Row("duration"), Row("done_for"))
        sWB.Append(vbCrLf)
        sWB.Append(vbCrLf)

        sWB.AppendFormat("Company : {0}  Type: {1}", Row("name"), Row("caller_type"))
        sWB.Append(vbCrLf)

        sValA = CType(Row("address1"), String)
        sWB.AppendFormat("Co addr : {0}", sValA)
        sWB.Append(vbCrLf)

        sValB = CType(Row("address2"), String)
        ' The second company address line is optional. It is tested untrimmed, so only a truly
        ' empty string suppresses it.
        If sValB.Length > 0 Then
            sWB.AppendFormat("Co addr2: {0}", sValB)
            sWB.Append(vbCrLf)
        End If

        sWB.AppendFormat("City    : {0} State: {1} Zip: {2}", Row("city"), Row("cstate"), Row("zip"))
        sWB.Append(vbCrLf)

        ' The caller phone is trimmed before HELPER_FormatPhone, and the extension is appended
        ' only when present.
        Dim sCallerPhone As String = CType(Row("caller_phone"), String).Trim
        Dim sCallerPhoneExt As String = CType(Row("caller_phone_ext"), String).Trim

        sWB.AppendFormat("Caller  : {0} Phone: {1}", Row("caller"), HELPER_FormatPhone(sCallerPhone))
        If sCallerPhoneExt.Length > 0 Then
            sWB.AppendFormat(" Ext: {0}", sCallerPhoneExt)
        End If
        sWB.Append(vbCrLf)

        ' The contact phone and extension are used without trimming, unlike the caller's, so
        ' surrounding spaces reach HELPER_FormatPhone and the length test.
        Dim sContactPhone As String = CType(Row("contact_phone"), String)
        Dim sContactPhoneExt As String = CType(Row("contact_phone_ext"), String)

        sWB.AppendFormat("Contact : {0} Phone: {1}", Row("contact"), HELPER_FormatPhone(sContactPhone))
        If sContactPhoneExt.Length > 0 Then
            sWB.AppendFormat(" Ext: {0}", sContactPhoneExt)
        End If
        sWB.Append(vbCrLf)

        'BestTime:
        sVal = CType(Row("best_time"), String).Trim
        ' Best time, pager, cellular, fax and email each produce a line only when their trimmed
        ' value is non-empty. An extension is appended only when its base number is present.
        If sVal.Length > 0 Then
            sWB.AppendFormat("BestTime: {0}", sVal)
            sWB.Append(vbCrLf)
        End If

        'Pager   :
        'Cellular:
        'Fax     :
        'Email   :    
        Dim sPager As String = CType(Row("pager"), String).Trim
        Dim sPagerExt As String = CType(Row("pager_ext"), String).Trim
        If sPager.Length > 0 Then
            sWB.AppendFormat("Pager   : {0}", sPager)
            If sPagerExt.Length > 0 Then
                sWB.AppendFormat(" Ext: {0}", sPagerExt)
            End If
            sWB.Append(vbCrLf)
        End If

        Dim sCell As String = CType(Row("cell"), String).Trim
        Dim sCellExt As String = CType(Row("cell_ext"), String).Trim
        If sCell.Length > 0 Then
            sWB.AppendFormat("Cellular: {0}", sCell)
            If sCellExt.Length > 0 Then
                sWB.AppendFormat(" Ext: {0}", sCellExt)
            End If
            sWB.Append(vbCrLf)
        End If

        Dim sFax As String = CType(Row("fax"), String).Trim
        Dim sFaxExt As String = CType(Row("fax_ext"), String).Trim
        If sFax.Length > 0 Then
            sWB.AppendFormat("Fax     : {0}", sFax)
            If sFaxExt.Length > 0 Then
                sWB.AppendFormat(" Ext: {0}", sFaxExt)
            End If
            sWB.Append(vbCrLf)
        End If

        Dim sEmail As String = CType(Row("email"), String).Trim
        If sEmail.Length > 0 Then
            sWB.AppendFormat("Email   : {0}", sEmail)
            sWB.Append(vbCrLf)
        End If
        ' A single blank line separates the contact block from remarks, whatever optional lines
        ' were written.
        sWB.Append(vbCrLf)

        Dim sRemarks As String = ""
        ' Remarks can be DBNull, and the literal text "NULL" is also treated as empty. The
        ' "Remarks : " label is still written, so the section always appears.
        If Not IsDBNull(Row("remarks")) Then
            sRemarks = CType(Row("remarks"), String).Trim
        End If
        If sRemarks = "NULL" Then
            sRemarks = ""
        End If
        sRemarks = String.Format("Remarks : {0}", sRemarks)
        ' As with the location, the wrapped remarks block ends with a lone ":" line.
        sWB.Append(DOWRAP(sRemarks, 70, ""))
        sWB.Append(vbCrLf)
        sWB.Append(":")
        sWB.Append(vbCrLf)

        'Submitted date: 09/03/08 Time: 11:35 Reference: 8232
        'Submitted date: 08/08/08 Time: 13:13
        sWB.AppendFormat("Submitted date: {0} Time: {1}", dtSubmitted.ToString("MM/dd/yy"), dtSubmitted.ToString("HH:mm"))

        ' The reference is appended to the submitted line only when it is non-empty after
        ' trimming.
        Dim sReference As String = CType(Row("reference"), String).Trim
        If sReference.Length > 0 Then
            sWB.AppendFormat(" Reference: {0}", sReference)
        End If
        sWB.Append(vbCrLf)

        sWB.Append("Members: ")
        sWB_Mems = New StringBuilder(512)
        ' Only members whose show flag is true are listed. Each trimmed code gets a leading space,
        ' so codes A1 and B2 build " A1 B2". This text goes to DOWRAP with width 70 and "Members:
        ' " as the third argument.
        For Each RowMem In m_DT_Ticket_Members.Rows
            If CType(RowMem("show"), Boolean) Then
                sWB_Mems.AppendFormat(" {0}", CType(RowMem("code"), String).Trim)
            End If
        Next
        sWB.Append(DOWRAP(sWB_Mems.ToString, 70, "Members: "))
        sWB.Append(vbCrLf)

        ' The detail part starts with two blank lines and then the comments.
        If bShowDetailData Then
            sWB.Append(vbCrLf)
            sWB.Append(vbCrLf)

            sVal = ""
            If Not IsDBNull(Row("comments")) Then
                sVal = CType(Row("comments"), String)
            End If

            ' Comments longer than 60 characters go through HelperFunc.WordWrap with width 60.
            ' Every CRLF in the result, wrapped or original, is then followed by "        : ",
            ' which is 10 characters like "Comments: ", so continuation lines line up under the
            ' first.
            If sVal.Length > 60 Then
                sVal = HelperFunc.WordWrap(60, sVal)
            End If
            sWB.AppendFormat("Comments: {0}", sVal.Replace(vbCrLf, vbCrLf & "        : "))
            sWB.Append(vbCrLf)
            sWB.Append(vbCrLf)

            ' The member table is written only when members exist. Act is the inverse of
            ' rem_inactive. Cty, Plc, Grd, Opr and Sty each show an A/R pair from their add and
            ' remove flags, and Ctr shows only R.
            If m_DT_Ticket_Members.Rows.Count > 0 Then
                sWB.Append("Member     Name                      Act Shw Dlv Cty Plc Grd Opr Sty Ctr")
                sWB.Append(vbCrLf)
                'NCRFC001   NC1 ONE CALL               Y   N   Y    A       A                     
                sWB.Append("========================================================================")
                sWB.Append(vbCrLf)

                ' From here on Row refers to member, delivery and other detail rows, not to the
                ' ticket row.
                For Each Row In m_DT_Ticket_Members.Rows
                    sVal = CType(Row("name"), String)
                    ' Names are cut to 25 characters and padded back to 25, and codes are padded
                    ' to 10. This keeps the flag columns under their headings unless a code is
                    ' longer than 10 characters.
                    If sVal.Length > 25 Then
                        sVal = sVal.Substring(0, 25)
                    End If
                    sWB.Append(CType(Row("code"), String).PadRight(10))
                    sWB.Append(" ")
                    sWB.Append(sVal.PadRight(25))
                    sWB.Append(" ")
                    sWB.Append(IIf(CType(Row("rem_inactive"), Boolean), "N", "Y"))
                    sWB.Append("   ")
                    sWB.Append(IIf(CType(Row("show"), Boolean), "Y", "N"))
                    sWB.Append("   ")
                    sWB.Append(IIf(CType(Row("deliver"), Boolean), "Y", "N"))
                    sWB.Append("   ")
                    sWB.Append(IIf(CType(Row("add_county"), Boolean), "A", " "))
                    sWB.Append(IIf(CType(Row("rem_county"), Boolean), "R", " "))
                    sWB.Append("  ")

                    sWB.Append(IIf(CType(Row("add_place"), Boolean), "A", " "))
                    sWB.Append(IIf(CType(Row("rem_place"), Boolean), "R", " "))
                    sWB.Append("  ")

                    sWB.Append(IIf(CType(Row("add_polygon"), Boolean), "A", " "))
                    sWB.Append(IIf(CType(Row("rem_polygon"), Boolean), "R", " "))
                    sWB.Append("  ")

                    sWB.Append(IIf(CType(Row("add_operator"), Boolean), "A", " "))
                    sWB.Append(IIf(CType(Row("rem_operator"), Boolean), "R", " "))
                    sWB.Append("  ")

                    sWB.Append(IIf(CType(Row("add_strategy"), Boolean), "A", " "))
                    sWB.Append(IIf(CType(Row("rem_strategy"), Boolean), "R", " "))
                    sWB.Append("  ")

                    sWB.Append(IIf(CType(Row("rem_contractor"), Boolean), "R", " "))
                    sWB.Append("   ")
                    sWB.Append(vbCrLf)
                Next
                sWB.Append(vbCrLf)
                sWB.Append(vbCrLf)
            End If
        End If

        '------
        If bShowDeliveries Or bShowDetailData Then
            If Not m_DT_Ticket_Deliveries Is Nothing AndAlso m_DT_Ticket_Deliveries.Rows.Count > 0 Then
                sWB.Append("Member     Name                           Delivered              Seq#  Type SID")
                sWB.Append(vbCrLf)
                sWB.Append("===============================================================================")
                sWB.Append(vbCrLf)
                Dim sName As String
                For Each Row In m_DT_Ticket_Deliveries.Rows
                    sName = CType(Row("name"), String)
                    ' Delivery names are cut and padded to 30 characters. The delivered time uses
                    ' a 12-hour clock with AM/PM, for example "09/05/2008 11:00:00 AM", which is
                    ' 22 characters.
                    If sName.Length > 30 Then
                        sName = sName.Substring(0, 30)
                    End If
                    sWB.Append(CType(Row("code"), String).PadRight(10))
                    sWB.Append(" ")
                    sWB.Append(sName.PadRight(30))
                    sWB.Append(" ")
                    dtDelivery = CType(Row("delivered"), Date)
                    sWB.Append(dtDelivery.ToString("MM/dd/yyyy hh:mm:ss tt"))
                    sWB.Append(" ")
                    sWB.Append(CType(Row("sequence"), String).PadRight(5))
                    sWB.Append(" ")
                    sWB.Append(CType(Row("destination_type"), String).PadRight(4))
                    sWB.Append("  ")
                    sWB.Append(CType(Row("sys_id"), String))
                    sWB.Append(vbCrLf)
                Next
                sWB.Append(vbCrLf)
            End If
        End If 'show deliveries

        ' The remaining sections appear only in the detail view, and each one is skipped when its
        ' table is Nothing or has no rows.
        If bShowDetailData Then
            If Not m_DT_Ticket_Polygons Is Nothing Then
                ' When HELPER_HaveColumn reports a "show" column, the grid table adds Show and Add
                ' columns from show and add_operator. Otherwise only grid name and polygon number
                ' are listed.
                Dim bShowAdds As Boolean = HELPER_HaveColumn(m_DT_Ticket_Polygons, "show")
                If m_DT_Ticket_Polygons.Rows.Count > 0 Then
                    If bShowAdds Then
                        sWB.Append("Grid             Polygon  Show  Add")
                        sWB.Append(vbCrLf)
                        sWB.Append("===================================")
                        sWB.Append(vbCrLf)
                        For Each Row In m_DT_Ticket_Polygons.Rows
                            sWB.Append(CType(Row("name"), String).PadRight(16))
                            sWB.Append(" ")
                            ' The polygon number is cast to Integer and padded to 9 characters so
                            ' the Show flag falls under its heading.
                            sWB.Append(CType(Row("polygon"), Integer).ToString.PadRight(9))
                            sWB.Append(" ")
                            sWB.Append(IIf(CType(Row("show"), Boolean), "Y", "N"))
                            sWB.Append("    ")
                            sWB.Append(IIf(CType(Row("add_operator"), Boolean), "Y", "N"))
                            sWB.Append(vbCrLf)
                        Next
                    Else
                        sWB.Append("Grid             Polygon")
                        sWB.Append(vbCrLf)
                        sWB.Append("===================================")
                        sWB.Append(vbCrLf)
                        For Each Row In m_DT_Ticket_Polygons.Rows
                            sWB.Append(CType(Row("name"), String).PadRight(16))
                            sWB.Append(" ")
                            sWB.Append(CType(Row("polygon"), Integer).ToString)
                            sWB.Append(vbCrLf)
                        Next
                    End If
                    sWB.Append(vbCrLf)
                End If
            End If

            '-------------------
            If Not m_DT_Ticket_Updates Is Nothing AndAlso m_DT_Ticket_Updates.Rows.Count > 0 Then
                sWB.Append("Updated                   Ticket    ")
                sWB.Append(vbCrLf)
                sWB.Append("=====================================")
                sWB.Append(vbCrLf)
                For Each Row In m_DT_Ticket_Updates.Rows
                    ' The 22-character update time is padded to 25, leaving three spaces before
                    ' the new ticket number.
                    sWB.Append(CType(Row("updated"), Date).ToString("MM/dd/yyyy hh:mm:ss tt").PadRight(25))
                    sWB.Append(CType(Row("new_ticket"), String))
                    sWB.Append(vbCrLf)
                Next
                sWB.Append(vbCrLf)
            End If
            '-------------------
            'Verified                   Ticket     Rev Type Account
            If Not m_DT_Ticket_Verifies Is Nothing AndAlso m_DT_Ticket_Verifies.Rows.Count > 0 Then
                sWB.Append("Verified               Ticket     Rev Type Account")
                sWB.Append(vbCrLf)
                sWB.Append("==================================================")
                sWB.Append(vbCrLf)
                For Each Row In m_DT_Ticket_Verifies.Rows
                    ' Each verify row shows the time, then the ticket padded to 10, the revision
                    ' to 3 and the type to 4, each followed by a space, and ends with verified_by
                    ' unpadded.
                    sWB.Append(CType(Row("verified"), Date).ToString("MM/dd/yyyy hh:mm:ss tt"))
                    sWB.Append(" ")
                    sWB.Append(CType(Row("ticket"), String).PadRight(10))
                    sWB.Append(" ")
                    sWB.Append(CType(Row("revision"), String).PadRight(3))
                    sWB.Append(" ")
                    sWB.Append(CType(Row("verified_type"), String).PadRight(4))
                    sWB.Append(" ")
                    sWB.Append(CType(Row("verified_by"), String))
                    sWB.Append(vbCrLf)
                Next
                sWB.Append(vbCrLf)
            End If
            '-------------------
            If Not m_DT_Ticket_Appointments Is Nothing AndAlso m_DT_Ticket_Appointments.Rows.Count > 0 Then
                sWB.Append("Member        Appointment Date")
                sWB.Append(vbCrLf)
                sWB.Append("==============================")
                sWB.Append(vbCrLf)
                For Each Row In m_DT_Ticket_Appointments.Rows
                    ' Appointment codes are padded to 13, then one space, so the 14-character code
                    ' cell matches the header's "Member" column.
                    sWB.Append(CType(Row("code"), String).PadRight(13))
                    sWB.Append(" ")
                    sWB.Append(CType(Row("appointment_date"), Date).ToString("MM/dd/yyyy hh:mm:ss tt"))
                    sWB.Append(vbCrLf)
                Next
                sWB.Append(vbCrLf)
            End If
            '-------------------
            'Member       Response   Responded                    Scheduled                    SysID 
            If Not m_DT_Ticket_Responses Is Nothing AndAlso m_DT_Ticket_Responses.Rows.Count > 0 Then
                sWB.Append("Member        Response   Responded               Scheduled              SysID")
                sWB.Append(vbCrLf)
                sWB.Append("=============================================================================")
                sWB.Append(vbCrLf)
                For Each Row In m_DT_Ticket_Responses.Rows
                    sWB.Append(CType(Row("code"), String).PadRight(14))
                    sWB.Append(CType(Row("response"), String).PadRight(11))
                    sWB.Append(CType(Row("responded"), Date).ToString("MM/dd/yyyy hh:mm:ss tt"))
                    sWB.Append("  ")
                    ' A DBNull scheduled time is replaced by 25 spaces, equal to the 22-character
                    ' date plus its three trailing spaces. This keeps SysID in the same column on
                    ' every response row.
                    If Not IsDBNull(Row("scheduled")) Then
                        sWB.Append(CType(Row("scheduled"), Date).ToString("MM/dd/yyyy hh:mm:ss tt"))
                        sWB.Append("   ")
                    Else
                        sWB.Append("                         ")
                    End If
                    sWB.Append(CType(Row("sys_id"), String))
                    sWB.Append(vbCrLf)
                Next
                sWB.Append(vbCrLf)
            End If

        End If

        ' The builder starts at 4096 characters only as a capacity hint. Longer tickets grow it
        ' automatically.
        Return sWB.ToString
    End Function

End Class
