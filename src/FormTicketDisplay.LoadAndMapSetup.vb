' Shows one ticket's details in a tabbed window and, when mapping is available, prepares a map
' page for the ticket's location. On load the form fills its controls, runs MAP_SETUP or drops the
' map tab, removes the tabs the application settings turn off, and puts the ticket number and
' revision in the caption. MAP_SETUP first resets all map state through CLEAR_DATA, then fills the
' location fields and adds the ticket's work-area polygon, a jump-to point and the ticket's grids.
' Grids are either fetched from a server in batches of up to fifty names or built locally from the
' grid names. Closing the form stops any playing sound, and the first activation resizes the
' window.
Imports System.Text
Imports TicketSearch.PolyMap

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the setup steps in a fixed order. Tabs are removed only after MAP_SETUP, and the
    ''' caption is set last from the ticket row.
    ''' </summary>
    Private Sub FormTicketDisplay_Load(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) Handles MyBase.Load
        InitControls()
        InitControlData()

        If m_AppData.m_bMappingAvailable Then
            MAP_SETUP()
        Else
            Me.TabControlTicket.TabPages.Remove(Me.TabPage_Map)
        End If

        If m_AppData.CommentsTabVisible = False Then Me.TabControlTicket.TabPages.Remove(Me.TabPage_Comments)
        If m_AppData.VerifiesTabVisible = False Then Me.TabControlTicket.TabPages.Remove(Me.TabPage_Verifies)
        If m_AppData.MembersTabVisible = False Then Me.TabControlTicket.TabPages.Remove(Me.TabPage_Members)
        If m_AppData.PolygonTabVisible = False Then Me.TabControlTicket.TabPages.Remove(Me.TabPage_Polygons)

        'hide and disable voice recordings button if disabled or user is web
        If (m_AppData.VoiceRecordingEnabled = False OrElse m_TicketData.GetTicketChannel().ToUpper = "WEB") Then
            ' The button is hidden when voice recording is off or when the ticket channel is
            ' "WEB". The ToUpper call makes that comparison ignore case, so "web" or "Web" also
            ' hides it.
            Me.btnVoiceRecording.Enabled = False
            Me.btnVoiceRecording.Visible = False
        End If

        ' Puts the caret at the start of the ticket text with nothing selected, so the text does
        ' not open highlighted.
        Me.txtTicket.Select(0, 0)
        Me.TabControlTicket.SelectedTab = TabPage_Ticket

        ' Needs at least one row in the ticket table, because Rows(0) throws on an empty table.
        ' For ticket 123 at revision 2 the caption becomes "Details:  Ticket 123-2".
        With m_TicketData.m_DT_Ticket.Rows(0)
            Me.Text = String.Format("Details:  Ticket {0}-{1}", CStr(.Item("ticket")), CStr(.Item("revision")))
        End With

    End Sub
    ''' <summary>
    ''' Stops playback only when a sound is playing, so closing an idle form makes no sound call.
    ''' </summary>
    Private Sub FormTicketDisplay_Closing(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If IsWavePlaying() Then
            Sound.PlayStop(6)
        End If
    End Sub


#Region " MAP PAGE STUFF "
    ''' <summary>
    ''' Fills the map page from the current ticket. CLEAR_DATA must run first because it replaces
    ''' the area and grid collections that the later steps add to. It also blanks the State and
    ''' County boxes, which this method then refills before grid loading reads them.
    ''' </summary>
    Public Sub MAP_SETUP()

        Dim Szgridlist As String
        Dim TicketAreaPolygon As MapPoly

        'Ticket info
        CLEAR_DATA()
        State.Text = m_TicketData.GetTicketState()
        County.Text = m_TicketData.GetTicketCounty(True)
        Place.Text = m_TicketData.GetTicketPlace
        Address.Text = m_TicketData.GetTicketAddressRange
        Street.Text = m_TicketData.GetTicketStreet
        Cross.Text = m_TicketData.GetTicketCross1
        Me.tktLocation.Text = m_TicketData.GetTicketLocation

        'Set current state/county values in qmap object (we may want to change from the defaults)
        m_QMAP.m_st = m_TicketData.GetTicketFIPS_ST
        m_QMAP.m_co = m_TicketData.GetTicketFIPS_CO

        'Area of work from shape
        Dim WorkArea As String = m_TicketData.GetTicketShapeVertexString()

        'marking with color implemented in map
        If WorkArea.Length > 0 Then
            ' A non-empty vertex string becomes one polygon with a 3-pixel blue outline and a 20%
            ' blue hatch. It is added to m_AreaSelected under its own Name. With no shape, the
            ' area button is disabled instead.
            TicketAreaPolygon = New MapPoly(WorkArea)
            TicketAreaPolygon.Pen = New Pen(Color.Blue, 3.0)
            TicketAreaPolygon.HatchBrush = New System.Drawing.Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent20, Color.Blue, Color.Transparent)
            m_QMAP.m_AreaSelected.Add(TicketAreaPolygon, TicketAreaPolygon.Name)
        Else
            btnArea.Enabled = False
        End If

        'Jump to Lat/Long
        Dim Latitude As String = ""
        Dim Longitude As String = ""
        ' The two strings are filled by reference and are used only when the call returns True.
        ' MapPoint takes longitude before latitude, and the same strings are shown in the jump
        ' boxes.
        If m_TicketData.GetTicketLatLongStrings(Latitude, Longitude) Then
            m_QMAP.m_JumpToLatLongPoint = New MapPoint(Longitude, Latitude, "JumpToLatLong")
            JumpToLat.Text = Latitude
            JumpToLong.Text = Longitude
        End If

        ' m_QMAP.m_st was set just above from the ticket's state FIPS value and is passed in here
        ' with the grid-list request.
        Szgridlist = m_TicketData.GetTicketGridList(True, m_QMAP.m_st)
        If Szgridlist.Length > 0 Then
            'Changes for Quickmap Gridding

            If m_AppData.m_bQuickMapGridding = False Then
                ' The setting picks the grid source. The server path queries shapes by name, and
                ' the QuickMap path builds each polygon locally from the grid name.
                MAP_HELPER_LoadGrids(Szgridlist)
            Else
                'Load GridsSelected from QuickMap Cache instead of MapServer
                MAP_HELPER_LoadGrids_QuickMap(Szgridlist)
            End If
        Else
            btnGridZoom.Enabled = False
        End If

        'DON'T SHOW RRmarkers or parcels for Evolve Users
        Select Case m_AppData.m_szCenterName
            ' For these center names, the railroad-marker and parcel tabs are removed from the
            ' map's own tab control. Any other name keeps both tabs.
            Case "UNCC", "USAS", "UTAH", "NCOC", "NCOCC"
                Me.TabControl1.TabPages.Remove(Me.tabRRMarkers)
                Me.TabControl1.TabPages.Remove(Me.tabParcel)
        End Select


        'ONLY SHOW LOGON MEMBER LIST/INFO IF TICKETUSER IS A QUICKMAP VIEWER/OPERATOR
        If m_AppData.MemberMapDataViewVisible = False Then
            ' The member tab stays only for users allowed to view member map data. The
            ' limited-access label then shows whether that view is restricted by member access.
            TabControl1.TabPages.Remove(tabMembers)
        Else
            Label_Map_LimitedMemberDataAccess.Visible = m_AppData.MemberMapDataViewByMemberAccess
        End If

        TabControl1.SelectedTab = tabFind
    End Sub
    ''' <summary>
    ''' Builds grid polygons without a server call by splitting the list on single spaces. Each
    ''' entry becomes either a whole grid or a gridlet, styled orange and keyed by the raw entry.
    ''' Nothing here resets m_GridsSelected, so the polygons add to whatever the collection already
    ''' holds.
    ''' </summary>
    Private Sub MAP_HELPER_LoadGrids_QuickMap(ByRef szGridList As String)
        Dim aryStr() As String
        Dim N, subgrid As Integer
        Dim GridPoly As MapPoly
        Dim g As String

        aryStr = szGridList.Split(" ".ToCharArray)
        'load the grid polygons
        N = aryStr.Length
        GridPoly = Nothing
        Dim clsGrid As New MapGrid
        For Each g In aryStr
            ' Only a hyphen after the first character marks a gridlet. An entry that starts with a
            ' hyphen falls through to the whole-grid branch.
            If g.IndexOf("-") > 0 Then
                ' The limit of 2 splits on the first hyphen only, and any further hyphens stay in
                ' the subgrid part. Val turns a non-numeric subgrid part into 0.
                Dim gParts() As String = g.Split(CType("-", Char()), 2)
                subgrid = Val(gParts(1))
                'Create a gridlet
                GridPoly = clsGrid.Get_Gridlet_Polygon(clsGrid.GridUnformat(gParts(0)), subgrid, 5)
            Else
                ' This value is assigned, but the whole-grid call below does not take it.
                subgrid = 255
                'Create a grid
                GridPoly = clsGrid.Get_Grid_Polygon(clsGrid.GridUnformat(g))
            End If

            ' The polygon's Name is overwritten with the raw list entry, so the collection key
            ' matches the text the ticket supplied.
            GridPoly.Pen = New Pen(Color.Orange, 3.0)
            GridPoly.HatchBrush = New System.Drawing.Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent20, Color.Orange, Color.Transparent)
            GridPoly.Name = g

            ' Collection.Add raises an error when the key already exists. Swallowing it keeps the
            ' first polygon for a repeated name and drops the later ones without notice.
            Try
                m_QMAP.m_GridsSelected.Add(GridPoly, GridPoly.Name)
            Catch ex As Exception
            End Try
        Next g
    End Sub
    ''' <summary>
    ''' Sends the grid names to the server in batches and replaces m_GridsSelected first. Blank
    ''' entries are skipped. A batch is flushed at 50 names or at the last array element, whichever
    ''' comes first. For example, 120 names give queries of 50, 50 and 20, and a trailing empty
    ''' entry still flushes the pending batch.
    ''' </summary>
    Private Sub MAP_HELPER_LoadGrids(ByRef szGridList As String)
        Dim aryStr() As String
        Dim N As Integer
        Dim i As Integer
        Dim szArgs As StringBuilder

        Dim strCmd As String
        Dim szGrid As String

        'breakout grids
        aryStr = szGridList.Split(" ".ToCharArray)
        'load the grid polygons
        N = aryStr.Length
        szArgs = New StringBuilder(4096)

        m_QMAP.m_GridsSelected = New Collection

        Dim GridLim As Integer = 0
        For i = 0 To N - 1
            szGrid = aryStr(i).Trim
            If szGrid.Length > 0 Then
                If GridLim = 0 Then
                    ' Setting Length to 0 empties the builder so it can be reused for the next
                    ' batch.
                    szArgs.Length = 0
                    szArgs.AppendFormat("QMBulk;searchshapes;{0};{1};grids;name;", State.Text, County.Text)
                    ' Doubling single quotes keeps a name that contains an apostrophe inside its
                    ' quoted literal.
                    szArgs.AppendFormat("name='{0}'", aryStr(i).Replace("'", "''"))
                Else
                    szArgs.AppendFormat(" or name='{0}'", aryStr(i).Replace("'", "''"))
                End If
                GridLim += 1
            End If

            If (GridLim = 50) Or ((i = (N - 1)) And (GridLim > 0)) Then
                szArgs.Append(" ORDER BY name;" & "False")
                ' The string returned by GetCommand is the server reply, which is parsed right
                ' away. Each batch is therefore fetched and loaded before the next one is built.
                strCmd = m_AppData.m_Lanletra.GetCommand(szArgs.ToString, True)
                MAP_HELPER_LoadGridsData(strCmd)
                GridLim = 0
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Expects a semicolon-separated reply with "OK" first, followed by one polygon description per
    ''' field. A reply that is not OK, or whose first record is blank, changes nothing and shows no
    ''' message. Duplicate names are collected and reported in a single warning per batch.
    ''' </summary>
    Private Sub MAP_HELPER_LoadGridsData(ByRef szResult As String)
        Dim result As String = szResult
        Dim RecArray() As String
        Dim MsgableNames As String
        Dim I As Integer
        Dim ClsPoly As MapPoly
        Dim exe As Exception

        RecArray = result.Split(";".ToCharArray)
        If RecArray.Length > 1 Then
            If (RecArray(0) = "OK") AndAlso (RecArray(1).Trim.Length > 0) Then
                MsgableNames = ""
                For I = 1 To RecArray.Length - 1
                    ClsPoly = New MapPoly(RecArray(I))
                    ClsPoly.Pen = New Pen(Color.Orange, 3.0)
                    ClsPoly.HatchBrush = New System.Drawing.Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent20, Color.Orange, Color.Transparent)

                    Try
                        m_QMAP.m_GridsSelected.Add(ClsPoly, ClsPoly.Name)
                    Catch exe
                        MsgableNames &= ClsPoly.Name & ","
                    End Try
                Next I
                If MsgableNames.Length > 0 Then
                    ' Removes the trailing comma left by the name-joining loop.
                    MsgableNames = MsgableNames.Substring(0, MsgableNames.Length - 1)
                    MsgBox("Warning, duplicate grid name(s) found for: " & MsgableNames & _
                           vbNewLine & vbNewLine & _
                           "Selected grids in map display may appear incorrectly.", MsgBoxStyle.Exclamation)
                End If

                ' The list box is rebuilt from the whole collection, not just this batch. After
                ' several batches it shows every grid loaded so far.
                lstGridsSelected.Items.Clear()
                Dim polyTemp As MapPoly
                For Each polyTemp In m_QMAP.m_GridsSelected
                    lstGridsSelected.Items.Add(polyTemp.Name)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the map to an empty state. It gives every map collection and marker a new instance,
    ''' turns off all drawing and pick modes, and clears the search boxes and lists. It then selects
    ''' the first map tab, resets the tool buttons as if the move button were clicked, and repaints
    ''' the map.
    ''' </summary>
    Private Sub CLEAR_DATA()
        's clears all data from all controls

        m_QMAP.m_PlacePt = New MapPoint
        m_QMAP.m_PlacePts = New Collection
        m_QMAP.m_StreetsList = New Collection
        m_QMAP.m_Streets2List = New Collection
        m_QMAP.m_AllOfStreet = New Collection
        m_QMAP.m_AllOfCross = New Collection
        m_QMAP.m_Intersection_Points = New Collection
        m_QMAP.m_Highlighted = New Collection
        m_QMAP.m_Grids = New Collection
        m_QMAP.m_GridsSelected = New Collection
        m_QMAP.m_GridsSearched = New Collection
        m_QMAP.m_AreaSelected = New Collection
        m_QMAP.m_Bullseye = New Collection
        m_QMAP.m_Blocks = New Collection
        m_QMAP.m_Distances = New Collection
        m_QMAP.m_DistanceDraw = New MapLine
        m_QMAP.m_Parcels = New ArrayList
        m_QMAP.m_ParcelPts = New Collection
        m_QMAP.m_ParcelHighlight = New MapPoly

        m_QMAP.m_RRMarkerPt = New MapPoint
        m_QMAP.m_RRMarkers = New ArrayList

        'reset actions 
        Map.Cursor = Cursors.NoMove2D
        m_QMAP.m_NearGet = False
        m_QMAP.m_InterGet = False
        m_QMAP.m_PlaceGet = False
        m_QMAP.m_BullseyeDraw = False
        m_QMAP.m_PolygonDraw = False
        m_QMAP.m_PolyLineDraw = False
        m_QMAP.m_DistanceOn = False
        m_QMAP.m_JumpToLatLongPointOn = False

        lstGridsSelected.Items.Clear()

        'search by address/cross stre
        Streets.Items.Clear()
        Search.Text = ""
        Searches.Items.Clear()
        Streets2.Items.Clear()

        'search by grid
        lstGridsSelected.Items.Clear()
        GridSearch.Text = ""
        GridList.Items.Clear()

        'search by Intersection
        Intersections.Items.Clear()


        'search by place
        PlaceSearch.Text = ""
        PlaceList.Items.Clear()

        'search by parcels

        txtParcelSearch.Text = ""
        ParcelList.Items.Clear()
        txtParcelName.Text = ""
        txtParcelOwner.Text = ""
        txtParcelClass.Text = ""

        'search by rr markers
        txtRRSearch.Text = ""
        RRMarkerList.Items.Clear()

        'search query for number
        pnlLat.Text = ""
        pnlLong.Text = ""
        pnlInfo.Text = ""

        'set tab 
        TabControl1.SelectedIndex = 0

        'clear jumptolatlong textboxes
        JumpToLat.Text = ""
        JumpToLong.Text = ""
        m_QMAP.m_JumpToLatLongPoint = New MapPoint

        'set buttons on form to moveonly 
        ResetMapButtons(btnMove, New System.EventArgs())

        'refresh everything
        Map.Refresh()
    End Sub
    ''' <summary>
    ''' The points are converted from the control's client coordinates to screen coordinates,
    ''' because DrawReversibleLine works in screen coordinates. The call is late-bound because obj
    ''' is typed as Object. Drawing the same line a second time inverts the pixels back and erases
    ''' it.
    ''' </summary>
    Private Sub DrawXorLine(ByRef obj As Object, ByVal p1 As System.Drawing.Point, ByVal p2 As System.Drawing.Point)
        p1 = obj.PointToScreen(p1)
        p2 = obj.PointToScreen(p2)
        ControlPaint.DrawReversibleLine(p1, p2, Color.Black)
    End Sub
#End Region


#Region "Deliveries Tab"

    Private Sub ShowTicketDataInfo()
        With m_TicketData
            If .m_DT_Ticket Is Nothing Then
                'No data to view..
            End If
            If .m_DT_Ticket Is Nothing Then
                'No data to view..
            End If
            If .m_DT_Ticket_Members Is Nothing Then
                'No data to view..
            End If
            If .m_DT_Ticket_Deliveries Is Nothing Then
                'No data to view..
            End If
            If .m_DT_Ticket_Polygons Is Nothing Then
                'No data to view..
            End If
            If .m_DT_Ticket_Updates Is Nothing Then
                'No data to view..
            End If
            If .m_DT_Ticket_Shape_Vertices Is Nothing Then
                'No data to view..
            End If
            If .m_DT_Ticket_Verifies Is Nothing Then
                'No data to view..
            End If
            If .m_DT_Ticket_Appointments Is Nothing Then
                'No data to view..
            End If
            If .m_DT_Ticket_Responses Is Nothing Then
                'No data to view..
            End If
        End With

    End Sub
#End Region

    ''' <summary>
    ''' Activated fires every time the form gains focus. The flag limits the resize to the first
    ''' activation.
    ''' </summary>
    Private Sub FormTicketDisplay_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If m_bInitialActivate Then
            m_bInitialActivate = False
            ResizeLarge()
        End If
    End Sub

    ''' <summary>
    ''' For a 1920x1040 working area, the window becomes 1792x896, placed at Left 64 and Top 72.
    ''' Either size is raised to MinimumSize when the margins would make it smaller.
    ''' </summary>
    Private Sub ResizeLarge()
        ' Maximize window dimensions while maintaining a minimum margin.
        Dim workingRect As Rectangle = SystemInformation.WorkingArea
        Dim minWidth As Integer = MinimumSize.Width
        Dim minHeight As Integer = MinimumSize.Height
        Dim verticalMargin As Integer = 72
        Dim horizontalMargin As Integer = 64
        Dim newWidth = workingRect.Width - (2 * horizontalMargin)
        Dim newHeight = workingRect.Height - (2 * verticalMargin)
        If newWidth < minWidth Then newWidth = minWidth
        If newHeight < minHeight Then newHeight = minHeight

        Me.Top = verticalMargin
        Me.Left = horizontalMargin
        Me.Width = newWidth
        Me.Height = newHeight
    End Sub


End Class
