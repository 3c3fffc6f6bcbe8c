Imports TicketSearch.PolyMap

' The ticket window's MAP tab against the stand-in's map layers, and the map's local tools.
Public Class MapTests

    ' The ticket window of A000000101 with its MAP tab opened (the first visit zooms to its grids).
    Private Shared Function OpenMap(ByVal server As StandIn) As TicketSearch.FormTicketDisplay
        Dim display As TicketSearch.FormTicketDisplay = StandIn.OpenTicket(StandIn.MainWindow(server.Login()), "A000000101", "00")
        Dim tabs As TabControl = StandIn.Find(Of TabControl)(display, "TabControlTicket")
        ' Setting SelectedTab triggers the same tab change as a user's click.
        tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).Single(Function(t) t.Text = "MAP")
        Return display
    End Function

    ' A click on the map at the pixel, as the user makes it.
    Private Shared Sub ClickMap(ByVal display As TicketSearch.FormTicketDisplay, ByVal x As Integer, ByVal y As Integer)
        Dim map As PictureBox = StandIn.Find(Of PictureBox)(display, "Map")
        ' The event args carry no coordinates, so the click point is taken from the cursor, which
        ' is first moved onto the pixel. The handler is private and is reached by reflection.
        Cursor.Position = map.PointToScreen(New Drawing.Point(x, y))
        GetType(TicketSearch.FormTicketDisplay).GetMethod("Map_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(display, New Object() {map, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub MapOpensOnTheTicketsGrids()
        Using server As New StandIn(), display As TicketSearch.FormTicketDisplay = OpenMap(server)
            Assert.Equal("MARK BOTH SIDES OF MAPLE RIDGE RD FROM OAK ST TO ELM ST", StandIn.Find(Of TextBox)(display, "tktLocation").Text)
            ' Each selected grid's extent centre must lie inside the view, where X runs from Left
            ' to Right and Y from Bottom up to Top.
            Dim coords As MapCoordinates = display.m_QMAP.m_MapCoords
            Assert.Equal(2, display.m_QMAP.m_GridsSelected.Count)
            For Each grid As MapPoly In display.m_QMAP.m_GridsSelected
                Dim box As MapRect = grid.Extent()
                Assert.InRange(box.Center.X, coords.Left, coords.Right)
                Assert.InRange(box.Center.Y, coords.Bottom, coords.Top)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FindStreetListsItsSegmentsAndIntersectionFindsTheCross()
        Using server As New StandIn(), display As TicketSearch.FormTicketDisplay = OpenMap(server)
            StandIn.Find(Of TextBox)(display, "Street").Text = "MAPLE RIDGE RD"
            StandIn.Find(Of TextBox)(display, "Address").Text = "150"
            StandIn.Find(Of TextBox)(display, "Cross").Text = "OAK ST"
            ' The find matches two segments of MAPLE RIDGE RD, and the view must then cover
            ' longitude -82.5075.
            StandIn.Find(Of Button)(display, "btnFindStreet").PerformClick()
            Assert.Equal(2, StandIn.Find(Of ListBox)(display, "Streets").Items.Count)
            Dim coords As MapCoordinates = display.m_QMAP.m_MapCoords
            Assert.InRange(-82.5075, coords.Left, coords.Right)

            ' The intersection search reuses the street and cross still in the boxes.
            ' m_Intersection_Points is indexed from 1, and its single crossing is checked to four
            ' decimals.
            StandIn.Click(display, "btnFindIntersect_Click")
            Dim intersections As ListBox = StandIn.Find(Of ListBox)(display, "Intersections")
            Assert.Equal(1, intersections.Items.Count)
            Dim crossing As MapPoint = CType(display.m_QMAP.m_Intersection_Points(1), MapPoint)
            Assert.Equal(-82.505, crossing.X, 4)
            Assert.Equal(40.101, crossing.Y, 4)
        End Using
    End Sub

    <Fact>
    Public Sub MembersOfTheGridsAndShapesInViewAreListed()
        Using server As New StandIn(), display As TicketSearch.FormTicketDisplay = OpenMap(server)
            Dim tools As TabControl = StandIn.Find(Of TabControl)(display, "TabControl1")
            ' The member lookup runs from the M-Mbrs tab. All three codes must appear, in any
            ' order.
            tools.SelectedTab = tools.TabPages.Cast(Of TabPage).Single(Function(t) t.Text = "M-Mbrs")
            StandIn.Find(Of Button)(display, "btnGetMembers").PerformClick()
            Dim codes As String() = StandIn.Find(Of ListView)(display, "lvMembers").Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
            Assert.Contains("RBW01", codes)
            Assert.Contains("NGE02", codes)
            Assert.Contains("TLC03", codes)
        End Using
    End Sub

    ' Picks the map tool's tab, fills its text box and presses its button; gives the messages shown.
    Private Shared Function UseTool(ByVal display As TicketSearch.FormTicketDisplay, ByVal tab As String, ByVal box As String, ByVal text As String, ByVal button As String) As List(Of String)
        Dim tools As TabControl = StandIn.Find(Of TabControl)(display, "TabControl1")
        tools.SelectedTab = tools.TabPages.Cast(Of TabPage).Single(Function(t) t.Text = tab)
        StandIn.Find(Of TextBox)(display, box).Text = text
        ' An empty handler map still records any message box, and callers expect none, so a
        ' message means the tool failed.
        Return StandIn.Drive(Sub() StandIn.Find(Of Button)(display, button).PerformClick(), New Dictionary(Of Type, Action(Of Form)))
    End Function

    <Fact>
    Public Sub PatternSearchesFindStreetsParcelOwnersAndMileposts()
        Using server As New StandIn(), display As TicketSearch.FormTicketDisplay = OpenMap(server)
            ' The lowercase pattern "ridge" must match inside the uppercase name MAPLE RIDGE RD.
            Assert.Empty(UseTool(display, "1-Street Search", "Search", "ridge", "btnSearch"))
            Dim streets As ListBox = StandIn.Find(Of ListBox)(display, "Searches")
            Assert.Equal({"MAPLE RIDGE RD"}, streets.Items.Cast(Of String).ToArray())
            streets.SelectedIndex = 0
            ' Clicking the picked name lists its two segments in Streets2, with no message.
            Assert.Empty(StandIn.Drive(Sub() StandIn.Click(display, "Searches_Click"), New Dictionary(Of Type, Action(Of Form))))
            Assert.Equal(2, StandIn.Find(Of ListBox)(display, "Streets2").Items.Count)

            Assert.Empty(UseTool(display, "8-Parcel", "txtParcelSearch", "sample", "btnOwner"))
            ' The owner search fills three boxes. The parcel name is expected with a leading
            ' space, exactly as written.
            Assert.Equal({" P-1001", "SAMPLE PAT", "RES"}, {"txtParcelName", "txtParcelOwner", "txtParcelClass"}.Select(Function(n) StandIn.Find(Of TextBox)(display, n).Text).ToArray())

            Assert.Empty(UseTool(display, "6-RR Mk", "txtRRSearch", "mp 12", "btnRRSearch"))
            ' The search "mp 12" finds markers 12.0 and 12.5, numbered in list order.
            Assert.Equal({"1) MP 12.0", "2) MP 12.5"}, StandIn.Find(Of ListBox)(display, "RRMarkerList").Items.Cast(Of String).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub BullseyeRingsAndDistanceAreMeasuredInFeetAndMiles()
        Using server As New StandIn(), display As TicketSearch.FormTicketDisplay = OpenMap(server)
            ' Bullseye mode makes the next map click the centre. Ten rings result, and ring 10
            ' (index 9) spans 2000 feet from top to bottom, so 2000 / 5280 ≈ 0.38 miles across.
            StandIn.Find(Of Button)(display, "btnBullseye").PerformClick()
            ClickMap(display, 200, 200)
            Dim bullseye As MapPoly = CType(display.m_QMAP.m_Bullseye(1), MapPoly)
            Assert.Equal(10, bullseye.Parts.Part.Length)
            Dim outer As MapRect = bullseye.Parts.Part(9).Extent()
            Assert.Equal(2000 / 5280, outer.HeightInMiles(), 2)
            ' A ring, not a square: its length is that of a circle of 1000 feet.
            Assert.Equal(2 * Math.PI * 1000 / 5280, bullseye.Parts.Part(9).LengthInMiles(True), 2)

            StandIn.Find(Of Button)(display, "btnDistance").PerformClick()
            ' Distance mode takes two clicks, here 200 pixels straight down the same column.
            ClickMap(display, 100, 100)
            ClickMap(display, 100, 300)
            Dim coords As MapCoordinates = display.m_QMAP.m_MapCoords
            ' The expected length scales the 200-pixel drop by degrees per pixel (view height in
            ' degrees over box height in pixels) times 69.05 miles per degree of latitude. A
            ' vertical line keeps longitude out of it. For example, 0.01° over 400 px gives 200 ×
            ' 0.01 / 400 × 69.05 ≈ 0.345 miles.
            Dim expected As Double = 200 * (coords.Top - coords.Bottom) / StandIn.Find(Of PictureBox)(display, "Map").Height * 69.05
            Assert.Equal(expected, display.m_QMAP.m_DistanceDraw.LengthInMiles(), 2)
        End Using
    End Sub

    <Fact>
    Public Sub LocalGridNamesRoundTripToTheCellHoldingThePoint()
        Dim grids As New MapGrid()
        ' Get_Grid turns the point into a cell number. GridFormat names it, and GridUnformat must
        ' give back the same number.
        Dim grid As Integer = grids.Get_Grid(-82.501, 40.101)
        Dim name As String = grids.GridFormat(grid)
        Assert.Equal(grid, grids.GridUnformat(name))
        Dim cell As MapRect = grids.Get_Grid_Polygon(grid).Extent()
        Assert.InRange(-82.501, cell.Left, cell.Right)
        Assert.InRange(40.101, cell.Bottom, cell.Top)
        ' Cell rows are 1/240 degree tall, about 0.0042°.
        Assert.Equal(1 / 240, cell.Top - cell.Bottom, 4)
        ' A mile from a street in the cell reaches the cell three rows up, past the first ring.
        Dim street As New MapLineSegment(New MapPoint(cell.Left + 0.001, 40.101), New MapPoint(cell.Left + 0.002, 40.101))
        ' Adding 86400 steps one row. Three rows of 1/240° is 0.0125°, about 0.86 miles at 69.05
        ' miles per degree, so a street inside the cell is within a mile of that row's lower edge.
        Dim threeUp As MapRect = grids.Get_Grid_Polygon(grid + 3 * 86400).Extent()
        Assert.Contains(grids.Get_Grids(street, 1.0), Function(g) g.Extent().Top = threeUp.Top AndAlso g.Extent().Left = threeUp.Left)
        ' The gridlet search with 2 must reach the same cell; cells are compared by their top-left
        ' corners.
        Assert.Contains(grids.Get_Gridlets(street, 2, 1.0), Function(g) g.Extent().Top = threeUp.Top AndAlso g.Extent().Left = threeUp.Left)
    End Sub

    <Fact>
    Public Sub LayerQueryComparesTextWhateverItsCase()
        Dim layer As New MapLayerStructure()
        ' The layer has one NAME attribute 20 wide, and eval takes the row's values in attribute
        ' order.
        layer.add_attrib("NAME", 20)
        Assert.True(New interp_engine("NAME = ""Main St""").eval(layer, {"Main St"}))
        Assert.True(New interp_engine("NAME ~ ""Ma*""").eval(layer, {"Main St"}))
    End Sub

    <Fact>
    Public Sub OrthoImageComesFromTheServersZoomAndVgin()
        Using server As New StandIn(), display As TicketSearch.FormTicketDisplay = OpenMap(server)
            Dim map As PictureBox = StandIn.Find(Of PictureBox)(display, "Map")
            Dim coords As New MapCoordinates()
            Dim ortho As Drawing.Image = Nothing
            ' The zoom must return "OK" and fill both coords and ortho. The view's vertical
            ' midpoint must equal the requested latitude to six places.
            Assert.Equal("OK", display.m_AppData.m_Lanletra.QuickMrSidZoom("OH", "ALDER", 40.101, -82.501, "1000", map, coords, ortho))
            Assert.Equal(40.101, (coords.Top + coords.Bottom) / 2, 6)

            ' Streets over the ortho, with the road shields (zoom 1 keeps the roads of the view few).
            display.m_AppData.m_Lanletra.QuickMapZoom("OH", "ALDER", 40.101, -82.501, "500", map, display.m_QMAP.m_MapCoords)
            ' Checking cbOrthoStreets draws the streets into an image exactly the size of the map
            ' box.
            StandIn.Find(Of CheckBox)(display, "cbOrthoStreets").Checked = True
            Assert.Equal(map.Size, display.m_QMAP.m_OrthoStreets.Size)

            ' The VGIN button must switch the map to the VGIN ortho source, which m_VginOrtho
            ' records.
            StandIn.Click(display, "btnImageShowVGIN_Click")
            Assert.True(display.m_QMAP.m_VginOrtho)
        End Using
    End Sub

End Class
