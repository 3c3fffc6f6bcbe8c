' Fills the ticket display form's text boxes, list views and tab pages from the ticket data
' already loaded into m_TicketData. The center name in m_AppData, and sometimes the user group,
' decides which tables are read, which columns are used and which tabs stay visible. Each section
' adds items whose subitems must line up, in order, with the list view's designer-defined columns.
' It then sizes those columns and removes the section's tab page when no item was added. Items are
' added without clearing the lists first, so the method expects empty list views and all tab pages
' still present.
Imports System.Web
Imports TicketSearch.CGlobals
Imports TicketSearch.CExtensions
Imports TicketSearch.CGridDisplaysStateByStateCode

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

#Region " Functions "
    ''' <summary>
    ''' Runs section by section in a fixed order: ticket text, comments, remarks, members, polygons,
    ''' deliveries, responses, appointments, updates, verifies. The first row of m_DT_Ticket is kept
    ''' in drw and used by the remarks section, so the comments section must run before it.
    ''' </summary>
    Private Sub InitControlData()
        ' The polygons table is checked once for its optional columns. Each polygon row can then
        ' add either the value or an empty subitem, and the later columns stay in place whichever
        ' way it goes.
        Dim bHave_gridlet As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Polygons, "gridlet")
        Dim bHave_polygon_show As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Polygons, "show")
        Dim bHave_add_operator As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Polygons, "add_operator")

        ' The ticket text reflects the three check boxes as they stand when this runs. The last
        ' argument is always False here.
        txtTicket.Text = m_TicketData.GetFormattedTicket(m_AppData,
                                                           CheckBoxShowTicketDetails.Checked,
                                                           CheckBoxShowMemberContacts.Checked,
                                                           CheckBoxShowMemberDeliveries.Checked,
                                                           False)

        Dim ch As ColumnHeader
        Dim dte As DateTime
        Dim drw As DataRow
        Dim lvi As ListViewItem

        Dim ln1 As Integer
        Dim szLine As String
        Dim szLine1 As String

        ' Both branches read row 0 of m_DT_Ticket, so the ticket table must have at least one row
        ' or the indexer throws. USAS and OUPS fill the comments tab from the "remarks" column;
        ' every other center uses "comments".
        If m_AppData.m_szCenterName = "USAS" Or m_AppData.m_szCenterName = "OUPS" Then
            drw = m_TicketData.m_DT_Ticket.Rows(0)
            txtComments.Text = ""
            If (Not IsDBNull(drw("remarks"))) Then
                txtComments.Text = CType(drw("remarks"), String)
            End If
            ' An empty comments box, whether from a null or an empty string, takes the Comments
            ' tab out of the tab control.
            If (txtComments.Text.Length = 0) Then TabControlTicket.TabPages.Remove(TabPage_Comments)
        Else
            drw = m_TicketData.m_DT_Ticket.Rows(0)
            txtComments.Text = ""
            If (Not IsDBNull(drw("comments"))) Then
                szLine1 = CType(drw("comments"), String)
                ' Only VUPS users whose group is SCC see the tab renamed to "Rules", and their
                ' text passes through the VUPS/SCC filter helper first. The group is compared
                ' case-insensitively because of ToUpper.
                If (m_AppData.m_szCenterName = "VUPS") AndAlso (m_AppData.m_szUserIngroup.ToUpper = "SCC") Then
                    TabPage_Comments.Text = "Rules"
                    szLine1 = HELPER__Filter_Comment_Text_For_VUPS_SCC(szLine1)
                End If
                txtComments.Text = szLine1
            End If
            If (txtComments.Text.Length = 0) Then TabControlTicket.TabPages.Remove(TabPage_Comments)
        End If

        ' drw still holds ticket row 0 from above. For USAS the "comments" column goes to this
        ' tab, since the Comments tab already shows "remarks". Groups beginning with WEB (any
        ' case) are excluded.
        If (m_AppData.m_szCenterName = "USAS" AndAlso (Not m_AppData.m_szUserIngroup.ToUpper.StartsWith("WEB"))) Then
            If (Not IsDBNull(drw("comments"))) Then
                txtRemarksRENREREL.Text = CType(drw("comments"), String)
            End If
            ' Trim means a value made only of whitespace also removes the tab.
            If (txtRemarksRENREREL.Text.Trim.Length = 0) Then TabControlTicket.TabPages.Remove(TabPage_RENREREL_Remarks)
        Else
            ' Every center other than USAS, and USAS web-group users, never see this tab.
            TabControlTicket.TabPages.Remove(TabPage_RENREREL_Remarks)
        End If

        ' ********************************************************************************************************************
        ' add the members to the members listview control
        ' ********************************************************************************************************************
        Select Case m_AppData.m_szCenterName
            ' All eleven recognised center names share one member layout. Code, deliver and show
            ' come first, then one add/remove pair per kind. The code column and every flag column
            ' are read without DBNull checks, so each must hold a value in every row.
            Case "UNCC", "USAS", "MISDIG", "MISSDIG", "UTAH", "VUPS", "JULIE LTS", "JULIE", "NCOC", "NCOCC", "OUPS"
                For Each drw In m_TicketData.m_DT_Ticket_Members.Rows
                    lvi = ListViewMembers.Items.Add(CType(drw("code"), String))
                    lvi.SubItems.Add(IIf(CType(drw("deliver"), Boolean), "Y", "N"))
                    lvi.SubItems.Add(IIf(CType(drw("show"), Boolean), "Y", "N"))

                    ' Each pair becomes at most two letters. add_county True with rem_county False
                    ' gives "A", both True give "AR", and neither gives an empty subitem.
                    szLine = String.Format("{0}{1}",
                                           IIf(CType(drw("add_county"), Boolean), "A", ""),
                                           IIf(CType(drw("rem_county"), Boolean), "R", ""))
                    lvi.SubItems.Add(szLine)

                    szLine = String.Format("{0}{1}",
                                           IIf(CType(drw("add_place"), Boolean), "A", ""),
                                           IIf(CType(drw("rem_place"), Boolean), "R", ""))
                    lvi.SubItems.Add(szLine)

                    szLine = String.Format("{0}{1}",
                                           IIf(CType(drw("add_street"), Boolean), "A", ""),
                                           IIf(CType(drw("rem_street"), Boolean), "R", ""))
                    lvi.SubItems.Add(szLine)

                    szLine = String.Format("{0}{1}",
                                           IIf(CType(drw("add_polygon"), Boolean), "A", ""),
                                           IIf(CType(drw("rem_polygon"), Boolean), "R", ""))
                    lvi.SubItems.Add(szLine)

                    szLine = String.Format("{0}{1}",
                                           IIf(CType(drw("add_operator"), Boolean), "A", ""),
                                           IIf(CType(drw("rem_operator"), Boolean), "R", ""))
                    lvi.SubItems.Add(szLine)

                    szLine = String.Format("{0}{1}",
                                           IIf(CType(drw("add_strategy"), Boolean), "A", ""),
                                           IIf(CType(drw("rem_strategy"), Boolean), "R", ""))
                    lvi.SubItems.Add(szLine)

                    ' Contractor and inactive have only a remove flag, so these columns show "R"
                    ' or nothing.
                    lvi.SubItems.Add(IIf(CType(drw("rem_contractor"), Boolean), "R", ""))
                    lvi.SubItems.Add(IIf(CType(drw("rem_inactive"), Boolean), "R", ""))
                Next
            Case Else
                ' An unrecognised center gets a critical message, and its member list stays empty.
                ' The method still carries on with the other sections.
                MsgBox("InitControlData(): I don't handle Center " & m_AppData.m_szCenterName, MsgBoxStyle.Critical)
        End Select
        For Each ch In ListViewMembers.Columns
            ' A width of -2 asks the list view to autosize each column to its header and content.
            ' The same step follows every section below.
            ch.Width = -2
        Next

        ' ********************************************************************************************************************
        ' add the polygons to the polygons listview control
        ' ********************************************************************************************************************
        Select Case m_AppData.m_szCenterName
            Case "UNCC", "USAS", "MISDIG", "MISSDIG", "UTAH", "VUPS", "JULIE LTS", "JULIE", "NCOC", "NCOCC", "OUPS"
                For Each drw In m_TicketData.m_DT_Ticket_Polygons.Rows
                    ' The county code is the state and county values joined with no separator;
                    ' "AB" and "123" give "AB123". That joined code is both the lookup key for the
                    ' county name in the first column and the value of the second column.
                    szLine = String.Format("{0}{1}", CType(drw("st"), String), CType(drw("co"), String))
                    lvi = ListViewPolygons.Items.Add(m_AppData.GET_COUNTY_NAME(szLine, True))

                    ' County Code
                    lvi.SubItems.Add(szLine)
                    If IsDBNull(drw("map")) = True Then
                        lvi.SubItems.Add("")
                    Else
                        lvi.SubItems.Add(CType(drw("map"), String))
                    End If

                    If IsDBNull(drw("name")) = True Then
                        lvi.SubItems.Add("")
                    Else
                        lvi.SubItems.Add(CType(drw("name"), String))
                    End If

                    If IsDBNull(drw("polygon")) = True Then
                        lvi.SubItems.Add("")
                    Else
                        ' The integer is converted implicitly to its string text when it is added
                        ' as a subitem.
                        lvi.SubItems.Add(CType(drw("polygon"), Integer))
                    End If

                    If bHave_gridlet = True Then
                        If IsDBNull(drw("gridlet")) = True Then
                            lvi.SubItems.Add("")
                        Else
                            ln1 = CType(drw("gridlet"), Integer)
                            ' Only gridlets 0 to 99 are shown, padded to two digits by D2. So 7
                            ' shows as "07", 42 as "42", and 100 or -1 as blank.
                            If (ln1 >= 0 And ln1 < 100) Then
                                lvi.SubItems.Add(String.Format("{0:D2}", ln1))
                            Else
                                lvi.SubItems.Add("")
                            End If
                        End If
                    Else
                        ' Padding with an empty subitem keeps the show and add_operator values
                        ' under their own columns when the gridlet column is absent.
                        lvi.SubItems.Add("")
                    End If

                    If bHave_polygon_show = True Then
                        lvi.SubItems.Add(IIf(CType(drw("show"), Boolean), "Y", "N"))
                    Else
                        lvi.SubItems.Add("")
                    End If

                    If bHave_add_operator = True Then
                        lvi.SubItems.Add(IIf(CType(drw("add_operator"), Boolean), "Y", "N"))
                    Else
                        lvi.SubItems.Add("")
                    End If

                Next
        End Select
        For Each ch In ListViewPolygons.Columns
            ch.Width = -2
        Next
        ' Centers outside the case list add no polygon items, so for them this tab is always
        ' removed.
        If (ListViewPolygons.Items.Count = 0) Then TabControlTicket.TabPages.Remove(TabPage_Polygons)

        ' ********************************************************************************************************************
        ' add the delivery info to the deliveries listview control
        ' ********************************************************************************************************************
        Select Case m_AppData.m_szCenterName
            Case "UNCC", "USAS", "MISDIG", "MISSDIG", "UTAH", "VUPS", "JULIE LTS", "JULIE", "NCOC", "NCOCC", "OUPS"
                ' These optional delivery columns are probed once per call. Unlike the polygon
                ' section, a missing column adds no subitem at all. Later values shift left:
                ' without "attempts", sys_id lands in the attempts column.
                Dim bHave_attempts As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Deliveries, "attempts")
                Dim bHave_sys_id As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Deliveries, "sys_id")
                Dim bHave_type As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Deliveries, "type")
                Dim bHave_category As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Deliveries, "category")
                Dim bHave_priority As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Deliveries, "priority")

                For Each drw In m_TicketData.m_DT_Ticket_Deliveries.Rows
                    ' The code column is read without a DBNull check; every other column in the
                    ' row tolerates nulls.
                    lvi = ListViewDeliveries.Items.Add(CType(drw("code"), String))

                    If IsDBNull(drw("name")) Then
                        lvi.SubItems.Add("")
                    Else
                        lvi.SubItems.Add(CType(drw("name"), String))
                    End If

                    If IsDBNull(drw("delivered")) Then
                        lvi.SubItems.Add("")
                    Else
                        dte = CType(drw("delivered"), DateTime)
                        ' The format gives a 12-hour clock with an AM/PM designator, so a time of
                        ' 14:05:09 shows as 02:05:09 PM with the month first in the date part.
                        lvi.SubItems.Add(dte.ToString("MM/dd/yyyy hh:mm:ss tt"))
                    End If

                    If IsDBNull(drw("sequence")) Then
                        lvi.SubItems.Add("")
                    Else
                        lvi.SubItems.Add(CType(drw("sequence"), Integer).ToString)
                    End If

                    If IsDBNull(drw("destination_type")) Then
                        lvi.SubItems.Add("")
                    Else
                        lvi.SubItems.Add(CType(drw("destination_type"), String))
                    End If

                    If bHave_attempts Then
                        If IsDBNull(drw("attempts")) Then
                            lvi.SubItems.Add("")
                        Else
                            lvi.SubItems.Add(CType(drw("attempts"), Integer).ToString)
                        End If
                    End If

                    If bHave_sys_id Then
                        If IsDBNull(drw("sys_id")) Then
                            lvi.SubItems.Add("")
                        Else
                            lvi.SubItems.Add(CType(drw("sys_id"), String))
                        End If
                    End If

                    If bHave_type Then
                        If IsDBNull(drw("type")) Then
                            lvi.SubItems.Add("")
                        Else
                            lvi.SubItems.Add(CType(drw("type"), String))
                        End If
                    End If

                    If bHave_category Then
                        If IsDBNull(drw("category")) Then
                            lvi.SubItems.Add("")
                        Else
                            lvi.SubItems.Add(CType(drw("category"), String))
                        End If
                    End If

                    If bHave_priority Then
                        If IsDBNull(drw("priority")) Then
                            lvi.SubItems.Add("")
                        Else
                            lvi.SubItems.Add(CType(drw("priority"), String))
                        End If
                    End If

                Next
        End Select
        For Each ch In ListViewDeliveries.Columns
            ch.Width = -2
        Next
        If (ListViewDeliveries.Items.Count = 0) Then TabControlTicket.TabPages.Remove(TabPage_Deliveries)

        ' ********************************************************************************************************************
        ' add the response info to the listview control
        ' ********************************************************************************************************************
        Select Case m_AppData.m_szCenterName
            ' Responses are shown for only these six center names. The other centers fall into
            ' empty case arms, so their response list stays empty and its tab is removed further
            ' down.
            Case "UNCC", "MISDIG", "MISSDIG", "VUPS", "NCOC", "NCOCC"
                Dim bHave_member As Boolean
                Dim szCode As String

                For Each drw In m_TicketData.m_DT_Ticket_Responses.Rows
                    lvi = ListViewResponses.Items.Add(CType(drw("code"), String))

                    If IsDBNull(drw("name")) Then
                        lvi.SubItems.Add("")
                    Else
                        lvi.SubItems.Add(CType(drw("name"), String))
                    End If

                    If IsDBNull(drw("revision")) Then
                        lvi.SubItems.Add("")
                    Else
                        lvi.SubItems.Add(CType(drw("revision"), String))
                    End If

                    ' response, responded, response_by and sys_id are read without DBNull checks,
                    ' so each response row must hold values for all four.
                    lvi.SubItems.Add(CType(drw("response"), String))

                    dte = CType(drw("responded"), DateTime)
                    lvi.SubItems.Add(dte.ToString("MM/dd/yyyy hh:mm:ss tt"))

                    lvi.SubItems.Add(CType(drw("response_by"), String))

                    If IsDBNull(drw("scheduled")) Then
                        lvi.SubItems.Add("")
                    Else
                        dte = CType(drw("scheduled"), DateTime)
                        lvi.SubItems.Add(dte.ToString("MM/dd/yyyy hh:mm:ss tt"))
                    End If

                    lvi.SubItems.Add(CType(drw("sys_id"), String))

                    ' The item's Tag keeps the response code string. It matches the "000" Tag
                    ' given to the placeholder rows added below.
                    lvi.Tag = CType(drw("response"), String)
                Next
                '
                ' now add 000 responses for any member we deliver to, but who haven't responded.
                bHave_member = False
                ' Adds a placeholder row for each member with both deliver and show set who has no
                ' response yet. Codes are matched case-insensitively against item text. With
                ' members ABC and XYZ both delivered and shown, and one response from "abc", only
                ' XYZ gets a placeholder. Each search scans every item already in the list,
                ' placeholders included.
                For Each drw In m_TicketData.m_DT_Ticket_Members.Rows
                    If (CType(drw("deliver"), Boolean) And CType(drw("show"), Boolean)) Then
                        szCode = CType(drw("code"), String)
                        bHave_member = False
                        For Each lvi In ListViewResponses.Items
                            If (String.Compare(lvi.Text, szCode, True) = 0) Then
                                bHave_member = True
                                Exit For
                            End If
                        Next
                        If (bHave_member = False) Then
                            lvi = ListViewResponses.Items.Add(drw("code"))
                            If IsDBNull(drw("name")) Then
                                lvi.SubItems.Add("")
                            Else
                                lvi.SubItems.Add(CType(drw("name"), String))
                            End If
                            ' The seven subitems follow the response layout: name, revision,
                            ' response, responded, response_by, scheduled, sys_id. "000" therefore
                            ' lands under the response column, and every other column is blank.
                            lvi.SubItems.Add("")
                            lvi.SubItems.Add("000")
                            lvi.SubItems.Add("")
                            lvi.SubItems.Add("")
                            lvi.SubItems.Add("")
                            lvi.SubItems.Add("")
                            lvi.Tag = "000"
                        End If
                    End If
                Next

                ' ****************************************************************************************************
                ' now put the response types into the response types list view control
                ' ****************************************************************************************************
                Dim crr_list As CResponseType
                ' Response types are listed for the same six centers only. Each item's Tag holds
                ' the whole CResponseType object, not just its abbreviation.
                For Each crr_list In m_AppData.m_RESPONSE_TYPES
                    lvi = ListViewResponseTypes.Items.Add(crr_list.m_szAbbrev)
                    lvi.SubItems.Add(crr_list.m_szDescription)
                    lvi.Tag = crr_list
                Next
                For Each ch In ListViewResponseTypes.Columns
                    ch.Width = -2
                Next

            ' These empty arms add nothing, just like Case Else, so these centers show no
            ' responses or response types.
            Case "USAS"
            Case "UTAH"
            Case "JULIE LTS"
            Case "JULIE"
            Case "OUPS"
            Case Else
        End Select


        For Each ch In ListViewResponses.Columns
            ch.Width = -2
        Next
        ' When no responses exist and no placeholders were needed, the Responses tab is removed.
        If (ListViewResponses.Items.Count = 0) Then TabControlTicket.TabPages.Remove(TabPage_Responses)

        ' ********************************************************************************************************************
        ' add the appointment info to the listview control
        ' ********************************************************************************************************************
        Select Case m_AppData.m_szCenterName
            ' Only UNCC fills appointments. Every other center leaves the list empty, which
            ' removes the Appointments tab below.
            Case "UNCC"
                For Each drw In m_TicketData.m_DT_Ticket_Appointments.Rows
                    lvi = ListViewAppointments.Items.Add(CType(drw("code"), String))
                    If IsDBNull(drw("name")) Then
                        lvi.SubItems.Add("")
                    Else
                        lvi.SubItems.Add(CType(drw("name"), String))
                    End If
                    If IsDBNull(drw("appointment_date")) Then
                        lvi.SubItems.Add("")
                    Else
                        dte = CType(drw("appointment_date"), DateTime)
                        lvi.SubItems.Add(dte.ToString("MM/dd/yyyy hh:mm:ss tt"))
                    End If
                Next
            Case "USAS"
            Case "MISDIG"
            Case "MISSDIG"
            Case "UTAH"
            Case "VUPS"
            Case "JULIE LTS"
            Case "JULIE"
            Case "NCOC"
            Case "NCOCC"
            Case "OUPS"
            Case Else
        End Select
        For Each ch In ListViewAppointments.Columns
            ch.Width = -2
        Next
        If (ListViewAppointments.Items.Count = 0) Then TabControlTicket.TabPages.Remove(TabPage_Appointments)

        ' ********************************************************************************************************************
        ' add the update info to the listview control
        ' ********************************************************************************************************************
        Select Case m_AppData.m_szCenterName
            Case "UNCC", "USAS", "MISDIG", "MISSDIG", "UTAH", "VUPS"
                ' The updates table may be Nothing, and then nothing is added. Null values show as
                ' the literal text "<null>" rather than blank, unlike the other sections.
                If Not (m_TicketData.m_DT_Ticket_Updates Is Nothing) Then
                    For Each drw In m_TicketData.m_DT_Ticket_Updates.Rows
                        If IsDBNull(drw("new_ticket")) Then
                            lvi = ListViewUpdates.Items.Add("<null>")
                        Else
                            lvi = ListViewUpdates.Items.Add(CType(drw("new_ticket"), String))
                        End If
                        If IsDBNull(drw("updated")) Then
                            lvi.SubItems.Add("<null>")
                        Else
                            dte = CType(drw("updated"), DateTime)
                            lvi.SubItems.Add(dte.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        End If
                    Next
                End If
            Case "JULIE LTS"
            Case "JULIE"
            Case "NCOC"
            Case "NCOCC"
            Case "OUPS"
            Case Else
        End Select
        For Each ch In ListViewUpdates.Columns
            ch.Width = -2
        Next
        If (ListViewUpdates.Items.Count = 0) Then TabControlTicket.TabPages.Remove(TabPage_Updates)

        ' ********************************************************************************************************************
        ' add the verifies to the verifies listview control
        ' ********************************************************************************************************************
        Select Case m_AppData.m_szCenterName
            Case "UNCC"
            Case "JULIE LTS"
            Case "JULIE"
            Case "NCOC"
            Case "NCOCC"
            ' Two verify row shapes are used. CTicketVerifiesV1 for these three centers fills four
            ' columns; CTicketVerifiesV2 for VUPS, OUPS and UTAH fills ten. UNCC, JULIE, JULIE
            ' LTS, NCOC, NCOCC and unlisted centers show no verifies.
            Case "USAS", "MISDIG", "MISSDIG"
                If Not (m_TicketData.m_DT_Ticket_Verifies Is Nothing) Then
                    Dim v1 As New CTicketVerifiesV1
                    For Each drw In m_TicketData.m_DT_Ticket_Verifies.Rows
                        ' One instance is reloaded by LoadFrom for each row. Its fields are read
                        ' into the list item before the next row replaces them.
                        v1.LoadFrom(drw)
                        lvi = ListViewVerifies.Items.Add(v1.m_ticket)
                        lvi.SubItems.Add(v1.m_revision)
                        lvi.SubItems.Add(v1.m_verified.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        lvi.SubItems.Add(v1.m_account)
                    Next
                End If

            Case "VUPS", "OUPS", "UTAH"
                If Not (m_TicketData.m_DT_Ticket_Verifies Is Nothing) Then
                    Dim v2 As New CTicketVerifiesV2
                    For Each drw In m_TicketData.m_DT_Ticket_Verifies.Rows
                        v2.LoadFrom(drw)
                        lvi = ListViewVerifies.Items.Add(v2.m_ticket)
                        lvi.SubItems.Add(v2.m_revision)
                        lvi.SubItems.Add(v2.m_verified.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        lvi.SubItems.Add(v2.m_account)
                        ' The completed time uses the same 12-hour format as verified, and follows
                        ' the four columns shared with the V1 layout.
                        lvi.SubItems.Add(v2.m_completed.ToString("MM/dd/yyyy hh:mm:ss tt"))
                        lvi.SubItems.Add(v2.m_taken_source)
                        lvi.SubItems.Add(v2.m_taken_version)
                        lvi.SubItems.Add(v2.m_verified_by)
                        lvi.SubItems.Add(v2.m_verified_type)
                        lvi.SubItems.Add(v2.m_verified_comments)
                    Next
                End If
        End Select
        For Each ch In ListViewVerifies.Columns
            ch.Width = -2
        Next
        ' Like each section before it, the Verifies tab is removed once the list is found empty.
        ' This is the last tab page the method may remove.
        If (ListViewVerifies.Items.Count = 0) Then TabControlTicket.TabPages.Remove(TabPage_Verifies)
    End Sub

#End Region

End Class
