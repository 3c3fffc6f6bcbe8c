' Builds the ticket display form's per-center layout and holds one text filter helper.
' InitControls reads m_AppData's center name to choose which list views get columns, and which
' columns. It reads m_TicketData's member contact and delivery tables to decide on the contacts
' checkbox and the optional delivery columns, so those tables must be loaded before it runs. It
' also fills the status bar panels, sets the ortho image buttons by default state and assigns
' tooltips. Columns.Add and Panels.Add append, so a second call would duplicate every column and
' panel. HELPER__Filter_Comment_Text_For_VUPS_SCC keeps only the "RULE MBRS:" lines of a block of
' text.
Option Strict Off
Option Explicit On

Imports TicketSearch.TicketData.ColumnNames
Imports System.Web
Imports System.Web.Mail
Imports System.IO
Imports System.Text

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Matches the center name by exact string, and each Select below repeats its own list of
    ''' names. Adding or renaming a center therefore means updating every list: the member, polygon
    ''' and delivery lists share one list of eleven names, while responses, appointments, updates
    ''' and verifies each use a different subset. A name not listed anywhere gets a message box and
    ''' otherwise empty list views.
    ''' </summary>
    Private Sub InitControls()
        '
        ' Ticket...
        '

        ' Make the memberss "show contacts" checkbox only visible for Utah, for now...

        '   We should probably figure out a more data-driven way to decide
        '   this, rather than based on a few fixed center names....

        CheckBoxShowMemberContacts.Visible = False

        ' The checkbox was hidden just above, so it becomes visible only when all three tests
        ' pass: the center is UTAH, the source is MainServer, and the contact table exists with at
        ' least one row. Every other path leaves it hidden.
        If m_AppData.m_szCenterName = "UTAH" Then

            '   If we're using the main database, get contact data (do not do this for Remedy)...

            If m_AppData.DataSource = AppData.SearchDataSource.MainServer Then

                ' The Nothing test must come before Rows.Count, because the contact table may not
                ' be loaded, and reading Count on Nothing would throw.
                If Not m_TicketData.m_DT_Member_Contacts Is Nothing Then

                    If m_TicketData.m_DT_Member_Contacts.Rows.Count > 0 Then

                        ' Turn on the member contacts checkbox...

                        CheckBoxShowMemberContacts.Visible = True
                        ' Checked as well as shown, so contacts are displayed by default whenever
                        ' there are any.
                        CheckBoxShowMemberContacts.Checked = True

                    End If 'if rows.count > 0

                End If  ' Not m_TicketData.m_DT_Member_Contacts Is Nothing

            End If  ' m_AppData.DataSource = AppData.SearchDataSource.MainServer

        End If 'Utah


        'make our list view lay out for the columns
        '
        Select Case m_AppData.m_szCenterName
            ' Adds eleven fixed columns, each 80 pixels wide. Column position sets the subitem
            ' index, so Member is column 0 and Inactive is column 10.
            Case "UNCC", "USAS", "MISDIG", "MISSDIG", "UTAH", "VUPS", "JULIE LTS", "JULIE", "NCOC", "NCOCC", "OUPS"

                ListViewMembers.Columns.Add("Member", 80, HorizontalAlignment.Left)
                ListViewMembers.Columns.Add("Deliver", 80, HorizontalAlignment.Left)
                ListViewMembers.Columns.Add("Show", 80, HorizontalAlignment.Left)
                ListViewMembers.Columns.Add("County", 80, HorizontalAlignment.Left)
                ListViewMembers.Columns.Add("Place", 80, HorizontalAlignment.Left)
                ListViewMembers.Columns.Add("Shape", 80, HorizontalAlignment.Left)
                ListViewMembers.Columns.Add("Grid", 80, HorizontalAlignment.Left)
                ListViewMembers.Columns.Add("Oper", 80, HorizontalAlignment.Left)
                ListViewMembers.Columns.Add("Strategy", 80, HorizontalAlignment.Left)
                ListViewMembers.Columns.Add("Contractor", 80, HorizontalAlignment.Left)
                ListViewMembers.Columns.Add("Inactive", 80, HorizontalAlignment.Left)

            Case Else
                ' Shows the error but does not stop the form. The later Selects add nothing for an
                ' unknown name, so the form opens with columnless lists.
                MsgBox("InitControls(): I don't currently handle Center " & m_AppData.m_szCenterName, MsgBoxStyle.Critical)
        End Select

        'lay out some columns in our list views
        '
        Select Case m_AppData.m_szCenterName

            Case "UNCC", "USAS", "MISDIG", "MISSDIG", "UTAH", "VUPS", "JULIE LTS", "JULIE", "NCOC", "NCOCC", "OUPS"

                ' Adds eight polygon columns. County comes first here, at index 0, while in the
                ' member list it sits at index 3.
                ListViewPolygons.Columns.Add("County", 80, HorizontalAlignment.Left)
                ListViewPolygons.Columns.Add("FIPS", 80, HorizontalAlignment.Left)
                ListViewPolygons.Columns.Add("Map", 80, HorizontalAlignment.Left)
                ListViewPolygons.Columns.Add("Name", 80, HorizontalAlignment.Left)
                ListViewPolygons.Columns.Add("Polygon", 80, HorizontalAlignment.Left)
                ListViewPolygons.Columns.Add("Gridlet", 80, HorizontalAlignment.Left)
                ListViewPolygons.Columns.Add("Show", 80, HorizontalAlignment.Left)
                ListViewPolygons.Columns.Add("Oper", 80, HorizontalAlignment.Left)

        End Select  ' m_AppData.m_szCenterName

        Select Case m_AppData.m_szCenterName

            Case "UNCC", "USAS", "MISDIG", "MISSDIG", "UTAH", "VUPS", "JULIE LTS", "JULIE", "NCOC", "NCOCC", "OUPS"

                ' DELIVERIES...

                '   Do we have an extra column not always present in screen sample data but
                '   received in the full "TicketSearch service" version of the screen search
                '   from the lookup data service?
                Dim haveAttempts As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Deliveries, "attempts")
                ' Each flag comes from m_TicketData.HELPER_HaveColumn on the deliveries table and
                ' gates one optional column added below. The table must therefore exist before
                ' this call.
                Dim haveSysID As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Deliveries, "sys_id")
                Dim haveType As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Deliveries, "type")
                Dim haveCategory As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Deliveries, "category")
                Dim havePriority As Boolean = m_TicketData.HELPER_HaveColumn(m_TicketData.m_DT_Ticket_Deliveries, "priority")

                ' These five columns are always present; the optional ones are appended after them
                ' in a fixed order: Attempts, SysID, Type, Category, Priority. For example, if
                ' only "sys_id" and "priority" are found, the list has seven columns, and SysID
                ' lands at index 5 instead of 6.
                ListViewDeliveries.Columns.Add("Member", 80, HorizontalAlignment.Left)
                ListViewDeliveries.Columns.Add("Name", 80, HorizontalAlignment.Left)
                ListViewDeliveries.Columns.Add("Delivered", 80, HorizontalAlignment.Left)
                ListViewDeliveries.Columns.Add("Seq", 80, HorizontalAlignment.Left)
                ListViewDeliveries.Columns.Add("Dest Type", 80, HorizontalAlignment.Left)

                ' Only a column found in the table gets a header, so the header count tracks the
                ' table's shape rather than the center.
                If haveAttempts Then
                    ListViewDeliveries.Columns.Add("Attempts", 80, HorizontalAlignment.Left)
                End If 'If haveAttempts
                If haveSysID Then
                    ListViewDeliveries.Columns.Add("SysID", 80, HorizontalAlignment.Left)
                End If ' haveSysID
                If haveType Then
                    ListViewDeliveries.Columns.Add("Type", 80, HorizontalAlignment.Left)
                End If ' haveType
                If haveCategory Then
                    ListViewDeliveries.Columns.Add("Category", 80, HorizontalAlignment.Left)
                End If ' haveCategory
                If havePriority Then
                    ListViewDeliveries.Columns.Add("Priority", 80, HorizontalAlignment.Left)
                End If ' havePriority

        End Select

        ' RESPONSES...

        Select Case m_AppData.m_szCenterName

            ' Only these six centers get response columns and the response types list. USAS, UTAH,
            ' JULIE, JULIE LTS and OUPS leave both lists without columns.
            Case "UNCC", "MISDIG", "MISSDIG", "VUPS", "NCOC", "NCOCC"

                ListViewResponses.Columns.Add("Member", 80, HorizontalAlignment.Left)
                ListViewResponses.Columns.Add("Name", 80, HorizontalAlignment.Left)
                ' Rev is narrower, at 32 pixels, than the usual 80.
                ListViewResponses.Columns.Add("Rev", 32, HorizontalAlignment.Left)
                ListViewResponses.Columns.Add("Response", 80, HorizontalAlignment.Left)
                ListViewResponses.Columns.Add("Responded", 80, HorizontalAlignment.Left)
                ListViewResponses.Columns.Add("Response By", 80, HorizontalAlignment.Left)
                ListViewResponses.Columns.Add("Scheduled", 80, HorizontalAlignment.Left)
                ListViewResponses.Columns.Add("SysID", 80, HorizontalAlignment.Left)

                ' And set up the responses types list with its columns...


                ListViewResponseTypes.Columns.Add("Abbrev", 80, HorizontalAlignment.Left)
                ' Description is four times the Abbrev width, 320 pixels against 80.
                ListViewResponseTypes.Columns.Add("Description", 320, HorizontalAlignment.Left)

        End Select

        ' Only UNCC gets appointment columns. The other listed cases are empty and add nothing,
        ' the same as an unlisted name.
        Select Case m_AppData.m_szCenterName
            Case "UNCC"
                ListViewAppointments.Columns.Add("Member", 80, HorizontalAlignment.Left)
                ListViewAppointments.Columns.Add("Name", 80, HorizontalAlignment.Left)
                ListViewAppointments.Columns.Add("Appointment Date", 80, HorizontalAlignment.Left)
            Case "USAS"
            Case "MISDIG", "MISSDIG"
            Case "UTAH"
            Case "VUPS"
            Case "JULIE LTS"
            Case "JULIE"
            Case "NCOC"
            Case "NCOCC"
            Case "OUPS"
        End Select

        Select Case m_AppData.m_szCenterName
            ' These six centers get the two update columns; the remaining cases are empty.
            Case "UNCC", "USAS", "MISDIG", "MISSDIG", "UTAH", "VUPS"
                ListViewUpdates.Columns.Add("New Ticket", 80, HorizontalAlignment.Left)
                ListViewUpdates.Columns.Add("Updated", 80, HorizontalAlignment.Left)
            Case "JULIE LTS"
            Case "JULIE"
            Case "NCOC"
            Case "NCOCC"
            Case "OUPS"
        End Select

        ' UNCC is listed but adds no verify columns, and neither do the JULIE or NCOC names.
        Select Case m_AppData.m_szCenterName
            Case "UNCC"
            Case "USAS", "MISDIG", "MISSDIG"
                ' A width of -2 makes a WinForms ListView size each column to fit its header text,
                ' rather than a fixed pixel width.
                ListViewVerifies.Columns.Add("Ticket", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Rev", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Verified", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Account", -2, HorizontalAlignment.Left)
            ' VUPS, OUPS and UTAH get ten columns. The first four match the USAS/MISDIG set in the
            ' same order, so indexes 0 to 3 mean the same thing in both layouts.
            Case "VUPS", "OUPS", "UTAH"
                ListViewVerifies.Columns.Add("Ticket", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Rev", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Verified", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Account", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Completed", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Source", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Version", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Verified By", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Type", -2, HorizontalAlignment.Left)
                ListViewVerifies.Columns.Add("Comments", -2, HorizontalAlignment.Left)
            Case "JULIE LTS", "JULIE"
            Case "NCOC"
            Case "NCOCC"
        End Select

        '
        ' Tabcontrol...
        '
        TabControlTicket.SelectedTab = TabPage_Ticket


        '
        ' Status bar stuff
        '
        pnlInfo.Width = CInt(500)
        ' Panels appear left to right in the order added: info (500), latitude (70), longitude
        ' (75), altitude (70).
        StatusBar1.Panels.Add(pnlInfo)

        pnlLat.Width = CInt(70)
        StatusBar1.Panels.Add(pnlLat)

        pnlLong.Width = CInt(75)
        StatusBar1.Panels.Add(pnlLong)

        pnlAltitude.Width = CInt(70)
        ' The altitude panel starts with the text "1000" before anything else writes to it.
        pnlAltitude.Text = "1000"
        StatusBar1.Panels.Add(pnlAltitude)

        ' Without ShowPanels, a WinForms StatusBar shows only its own Text property, and the four
        ' panels just added would not be drawn.
        StatusBar1.ShowPanels = True


        '
        ' Bullseye vs none - toolbar button "Alt 2"...
        '
        btnAlt2.FlatStyle = System.Windows.Forms.FlatStyle.Flat

        '
        ' Lay out "show ortho button" stuff for Virignia vs others...
        '
        If m_AppData.m_szDefaultState = "VA" Then
            '
            ' VA - ortho is NAIP via MapPoint (and VGIN if enabled)....
            '
            btnImageShow.Text = "&NAIP"
            ' The ampersand makes N the keyboard mnemonic for the button. The VGIN button is made
            ' visible here but its Enabled state is not changed, so it keeps whatever the designer
            ' set.
            btnImageShowVGIN.Visible = True
            ' Renames the image tab only for VA; other states keep the tab's designer text.
            tabImage.Text = "9-Ortho"
        Else
            '
            ' Other states - only give them the VGIN button if its there...
            '
            btnImageShowVGIN.Visible = False
            ' Outside VA the button is both hidden and disabled, so it cannot be clicked or
            ' activated even if something later makes it visible.
            btnImageShowVGIN.Enabled = False
        End If
        '
        ' Tooltips for various controls
        '
        ToolTip1.SetToolTip(btnRestore, "Restore Lookup Fields from original ticket information")
        ' Every tooltip below is registered on the single ToolTip1 component. SetToolTip replaces
        ' any earlier text for the same control, so unlike the columns and panels these do not
        ' pile up if InitControls runs again.
        ToolTip1.SetToolTip(btnMove, "Map move (center on mouse click)")
        ToolTip1.SetToolTip(btnGrids, "Grid display and selection")
        ToolTip1.SetToolTip(btnBullseye, "Bullseye (100 foot circles)")
        ToolTip1.SetToolTip(btnNear, "Display nearest street information with mouse click on map")
        ToolTip1.SetToolTip(btnInterGet, "Display intersections for nearest street with mouse click on map")
        ToolTip1.SetToolTip(btnPlace, "Display place information with mouse click on map")
        ToolTip1.SetToolTip(btnDistance, "Measure distance(s) with line")
        ToolTip1.SetToolTip(btnAlt1, "Map zoom - level 1")
        ' btnAlt2 also had its FlatStyle set to Flat above; the tooltip describes only its zoom
        ' role.
        ToolTip1.SetToolTip(btnAlt2, "Map zoom - level 2")
        ToolTip1.SetToolTip(btnAlt3, "Map zoom - level 3")
        ToolTip1.SetToolTip(btnAlt4, "Map zoom - level 4")
        ToolTip1.SetToolTip(btnAlt5, "Map zoom - level 5")
        ToolTip1.SetToolTip(btnZoomOut, "Map zoom - step out")
        ToolTip1.SetToolTip(BtnZoomIn, "Map zoom - step in")
        ToolTip1.SetToolTip(btnCounty, "Map zoom - County level")
        ToolTip1.SetToolTip(btnArea, "Map zoom to selected area")
        ToolTip1.SetToolTip(btnGridZoom, "Map zoom to selected grids")
        ToolTip1.SetToolTip(btnStreet, "Highlight current street on map (if found)")
        ToolTip1.SetToolTip(btnCross, "Highlight current cross street on map (if found)")
        ToolTip1.SetToolTip(btnStreets, "List all streets within the current map view")

        ' tabGeo - Location

        ToolTip1.SetToolTip(State, "State")
        ToolTip1.SetToolTip(Place, "Place")
        ' The example range "100-200" shown to the user is the address form this field accepts.
        ToolTip1.SetToolTip(Address, "Address or address range (ex: 100-200)")
        ToolTip1.SetToolTip(Street, "Street")
        ToolTip1.SetToolTip(Cross, "Cross street or nearest intersecting street")
        ToolTip1.SetToolTip(btnSwap, "Swap the street and cross street")

        ' tabGeo - Streets

        ToolTip1.SetToolTip(Streets, "List of streets found (click to move to)")
        ToolTip1.SetToolTip(btnFindStreet, "Find the street")
        ToolTip1.SetToolTip(btnFindCross, "Find the cross street")
        ToolTip1.SetToolTip(btnCopyStreet, "Copy the selected street to street")
        ToolTip1.SetToolTip(btnCopyCross, "Copy the selected street to cross street")
        ToolTip1.SetToolTip(btnSearch, "Search for street entered below")
        ToolTip1.SetToolTip(btnCopyFromStreet, "Copy from street above to search below")
        ToolTip1.SetToolTip(btnCopyFromCross, "Copy from cross street above to search below")
        ' The wildcard hint (?*#[]) is repeated on each search box for streets, grids, places,
        ' parcels and mileposts.
        ToolTip1.SetToolTip(Search, "Street name to search for (also uses wildcards (?*#[])")
        ToolTip1.SetToolTip(Searches, "Street names found (click for detailed street info")
        ToolTip1.SetToolTip(btnCopyStreet2, "Copy selected street below to street")
        ToolTip1.SetToolTip(btnCopyCross2, "Copy selected street below to cross street")
        ToolTip1.SetToolTip(Streets2, "List of streets found (click to move to)")

        ' tabGeo - Grids

        ToolTip1.SetToolTip(btnGridAdd, "Add a grid by entering the grid name")
        ToolTip1.SetToolTip(btnGridDelete, "Delete the seleted grid below")
        ToolTip1.SetToolTip(btnGridsSelectedClear, "Clear all grids")
        ToolTip1.SetToolTip(lstGridsSelected, "Grids that are currently selected")
        ToolTip1.SetToolTip(btnGridFind, "Find the grid entered below")
        ToolTip1.SetToolTip(btnGridSearch, "Search for the grid entered below")
        ToolTip1.SetToolTip(btnGridSearchAdd, "Add the selected grid from below to the selected grid list")
        ToolTip1.SetToolTip(GridSearch, "Grid to find or search for (also uses wildcards (?*#[])")
        ToolTip1.SetToolTip(GridList, "List of grids found (click to move to)")

        ' tabGeo - Intersections

        ToolTip1.SetToolTip(btnFindIntersect, "Find the intersection using the full street names")
        ToolTip1.SetToolTip(btnSearchIntersection, "Search for the intersection using partial street names")
        ToolTip1.SetToolTip(btnCopyIntesection, "Copy intersection names to street and cross street")
        ToolTip1.SetToolTip(Intersections, "List of intersections found (click to move to)")

        ' tabGeo - Places

        ToolTip1.SetToolTip(btnPlaceFind, "Find the place entered below")
        ToolTip1.SetToolTip(btnPoint, "Select a lat/long point")
        ToolTip1.SetToolTip(btnPlaceSearch, "Search for the place entered below")
        ToolTip1.SetToolTip(btnCopyFromPlace, "Copy the place to the search below")
        ToolTip1.SetToolTip(PlaceSearch, "Place to find or search for (also uses wildcards (?*#[])")
        ToolTip1.SetToolTip(btnCopyToPlace, "Copy selected place below to place")
        ToolTip1.SetToolTip(PlaceList, "List of places found (click to move to)")

        ' tabGeo - Jump To Lat/Long

        ToolTip1.SetToolTip(JumpToLat, "Latitude to jump to (as decimal degrees)")
        ToolTip1.SetToolTip(JumpToLong, "Longitude to jump to (as decimal degrees)")
        ToolTip1.SetToolTip(btnJumpToLatLong, "Jump to given Lat/Long")
        ToolTip1.SetToolTip(btnJumpToLatLongClear, "Clear Lat/Long marker from screen")
        ToolTip1.SetToolTip(btnJumpToLatLongRemove, "Remove Lat/Long marker and data")

        ' tabTicket

        ToolTip1.SetToolTip(tktLocation, "The location description from the ticket")

        ' tabMember - Parcels

        ToolTip1.SetToolTip(btnParcelShow, "Display parcels within current map view")
        ToolTip1.SetToolTip(btnParcelHide, "Hide parcels")
        ToolTip1.SetToolTip(btnParcelInfo, "Select parcels to display more information")
        ToolTip1.SetToolTip(txtParcelName, "The parcel's name")
        ToolTip1.SetToolTip(txtParcelOwner, "The owner of the parcel")
        ToolTip1.SetToolTip(txtParcelClass, "The classification for the parcel")
        ToolTip1.SetToolTip(btnParcelCopyFromStreet, "Copy street and address to parcel search")
        ToolTip1.SetToolTip(btnParcelFind, "Find the parcel name entered below")
        ToolTip1.SetToolTip(btnParcelSearch, "Search for the parcel name entered below")
        ToolTip1.SetToolTip(btnParcelUse, "Use selected parcel as work area")

        ' tabImage

        ToolTip1.SetToolTip(btnImageShow, "Display areial photo image (if available) within current map view")
        ' This tooltip is assigned in every state, even where the button was hidden above; it only
        ' shows if the button is visible.
        ToolTip1.SetToolTip(btnImageShowVGIN, "Display VGIN areial photo image within current map view")
        ToolTip1.SetToolTip(btnImageHide, "Hide areial photo image")
        ToolTip1.SetToolTip(btnImageColorReset, "Reset image colors to defaults")

        ' tabMember - Owners

        ToolTip1.SetToolTip(btnOwner, "Find the parcel owner entered below")
        ' This search box serves both parcel name and owner lookups, as its tooltip says.
        ToolTip1.SetToolTip(txtParcelSearch, "Parcel name/owner to search for (also uses wildcards (?*#[])")
        ToolTip1.SetToolTip(ParcelList, "List of parcels found (click to move to)")

        ' tabMember - Railroad mileposts

        ToolTip1.SetToolTip(btnRRFind, "Find the railroad milepost entered below")
        ToolTip1.SetToolTip(btnRRSearch, "Search for the railroad milepost entered below")
        ToolTip1.SetToolTip(btnRRShow, "Display the railroad mileposts within the current map view")
        ToolTip1.SetToolTip(txtRRSearch, "Railroad milepost to search for (also uses wildcards (?*#[])")
        ToolTip1.SetToolTip(RRMarkerList, "List of railroad mileposts found (click to move to)")


    End Sub


    ' --- HELPERS ---

    Private Function HELPER__Filter_Comment_Text_For_VUPS_SCC(ByVal szText As String) As String


        ' Returns only the lines of szText whose upper-cased form starts with "RULE MBRS:". Each
        ' kept line has its original casing and is followed by CRLF. For "Rule mbrs: A", "note"
        ' and "RULE MBRS: B" on separate lines, the result is "Rule mbrs: A" CRLF "RULE MBRS: B"
        ' CRLF. An empty string gives an empty result, and StringReader throws when passed
        ' Nothing.
        Dim objSR As New StringReader(szText)
        Dim objSB As New StringBuilder
        Dim szLine As String
        Dim szStartsWith As String = "RULE MBRS:"


        ' This is a priming read before the loop. ReadLine accepts CR, LF or CRLF as line breaks
        ' and returns Nothing past the last line, which ends the loop.
        szLine = objSR.ReadLine
        While Not (szLine Is Nothing)

            ' Only the test is upper-cased, so the prefix matches in any casing. A line with
            ' leading spaces before the prefix does not match.
            If szLine.ToUpper.StartsWith(szStartsWith) Then

                objSB.Append(szLine)
                ' Every kept line gets CRLF, including the last one, so a non-empty result always
                ' ends with a line break. Mixed input breaks are normalised to CRLF.
                objSB.Append("" & vbCrLf)

            End If 'If szLine.StartsWith(szStartsWith)

            ' Reading the next line at the bottom of the loop keeps the Nothing test at the top as
            ' the single exit point.
            szLine = objSR.ReadLine

        End While

        ' Closing the reader releases it; the result is already held in objSB.
        objSR.Close()


        ' If no line matches, the result is an empty string rather than Nothing.
        Return objSB.ToString

    End Function

End Class
