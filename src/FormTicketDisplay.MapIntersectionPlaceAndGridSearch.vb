' Drives the ticket form's map tools: altitude buttons, street and cross-street intersection
' search, place search, grid search and a hand-built list of selected grids. Each search sends a
' semicolon-delimited command through m_AppData.m_Lanletra.GetCommand and expects a reply of "OK"
' followed by one record per semicolon field. Those records become PolyMap objects stored in
' collections on m_QMAP, and a list box shows matching names. Selecting an entry recenters the map
' with QuickMapZoom at the altitude held in pnlAltitude, puts a marker or outline in m_FlashPt or
' m_FlashLn, and starts HighLight on a new thread.
Imports System.Drawing.Drawing2D
Imports TicketSearch.PolyMap

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' One handler for the five altitude presets, the county button and both zoom buttons; it
    ''' branches on the clicked button's caption. The result always ends in pnlAltitude.Text, which
    ''' this handler and every later zoom read.
    ''' </summary>
    Private Sub btnAlt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCounty.Click, btnAlt1.Click, btnAlt2.Click, btnAlt3.Click, btnAlt4.Click, btnAlt5.Click, BtnZoomIn.Click, btnZoomOut.Click
        Dim l As Integer
        Dim z As Integer

        btnAlt1.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnAlt2.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnAlt3.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnAlt4.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnAlt5.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnCounty.FlatStyle = Windows.Forms.FlatStyle.Standard
        ' sender is used late bound here and in the Select, so this depends on Option Strict being
        ' off. The zoom buttons reset themselves to Standard below, so only a preset or county
        ' button stays shown as flat.
        sender.flatstyle = Windows.Forms.FlatStyle.Flat
        Select Case sender.text
            Case "1"
                Me.pnlAltitude.Text = 500
            Case "2"
                Me.pnlAltitude.Text = 1000
            Case "3"
                Me.pnlAltitude.Text = 1500
            Case "4"
                Me.pnlAltitude.Text = 2500
            Case "5"
                Me.pnlAltitude.Text = 5000
            Case "C"
                Me.pnlAltitude.Text = -1
            Case "+"
                ' "+" lowers the altitude to zoom in. At or below 5000 it steps by 250; above that
                ' it steps by 1250. For example, 5000 becomes 4750 and 6000 becomes 4750. The text
                ' is converted implicitly to Integer.
                l = pnlAltitude.Text
                If l <= 5000 Then
                    Me.pnlAltitude.Text = (l) - 250
                Else
                    Me.pnlAltitude.Text = (l) - 1250
                End If
                ' This sets a floor of 100. For example, 300 steps to 50 and is then raised to
                ' 100.
                If Val(Me.pnlAltitude.Text) < 100 Then Me.pnlAltitude.Text = "100"
                sender.flatstyle = Windows.Forms.FlatStyle.Standard
            Case "-"
                z = pnlAltitude.Text
                ' "-" raises the altitude with no upper limit. The test here is a strict
                ' less-than, unlike the "+" case. For example, 4750 becomes 5000, and 5000 then
                ' becomes 6250.
                If z < 5000 Then
                    Me.pnlAltitude.Text = (z) + 250
                Else
                    Me.pnlAltitude.Text = (z) + 1250
                End If
                sender.flatstyle = Windows.Forms.FlatStyle.Standard
        End Select

        ' The zoom keeps the current map center and applies the new altitude. For "C" the value -1
        ' is passed as it stands.
        Me.m_AppData.m_Lanletra.QuickMapZoom(Me.State.Text, Me.County.Text, Me.m_QMAP.m_MapCoords.CenterY, Me.m_QMAP.m_MapCoords.CenterX, Me.pnlAltitude.Text, Me.Map, Me.m_QMAP.m_MapCoords)
        If sender.text = ("C") Then
            ' After a county zoom, the altitude text is replaced with a value derived from the new
            ' view's height: miles times 0.6666 times 1609.344 metres per mile. For example, a
            ' height of 3 miles gives 3 × 0.6666 × 1609.344 ≈ 3218.4, which rounds to 3218.
            Me.pnlAltitude.Text = Math.Round(m_QMAP.m_MapCoords.ToPolygon.Extent.HeightInMiles * 0.6666 * 1609.344)
        End If
    End Sub

    ''' <summary>
    ''' Find matches roads whose fullname equals the expanded name. Search matches on fename using
    ''' the short name. Every street record is tested against every cross record, and each distinct
    ''' crossing point becomes a numbered list entry.
    ''' </summary>
    Private Sub btnFindIntersect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFindIntersect.Click, btnSearchIntersection.Click
        Dim s As String
        Dim Item, Item2 As MapLine
        Dim IPic As Integer
        Dim Pt As MapPoint, Pt2 As MapPoint
        Dim StreetColl As New Collection
        Dim CrossColl As New Collection
        Dim StreetNames As New Collection
        Dim CrossNames As New Collection


        If ((Me.Street.Text.Trim.Length = 0) Or (Me.Cross.Text.Trim.Length = 0)) Then
            MsgBox("Must have a street and cross street!")
            Exit Sub
        Else
            IPic = 1
            Me.Intersections.Items.Clear()


            ' These three collections are replaced on each run so that earlier results are not
            ' drawn or listed again.
            Me.m_QMAP.m_Intersection_Points = New Collection
            Me.m_QMAP.m_AllOfStreet = New Collection
            Me.m_QMAP.m_AllOfCross = New Collection

            ' abbr fills m_abbr.ful and m_abbr.nme, which the query below reads, so it must run
            ' before the query is built. Single quotes are doubled to keep the quoted literal
            ' intact.
            m_QMAP.m_abbr.abbr(Me.Street.Text)
            If sender Is Me.btnFindIntersect Then
                s = Me.m_AppData.m_Lanletra.GetCommand( _
                    String.Concat("QMBulk;searchshapes;" & Me.State.Text, _
                                  ";", Me.County.Text, _
                                  ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fullname='" & m_QMAP.m_abbr.ful.Replace("'", "''"), _
                                  "';True"), True)
            Else
                s = Me.m_AppData.m_Lanletra.GetCommand( _
                    String.Concat("QMBulk;searchshapes;" & Me.State.Text, _
                                  ";", Me.County.Text, _
                                  ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fename='" & m_QMAP.m_abbr.nme.Replace("'", "''"), _
                                  "';True"), True)
            End If
            Dim Divisor() As Char = {";"c}
            Dim Parts() As String
            Dim i As Integer, ptIntersect As MapPoints


            ' Only a reply whose first field is "OK" and whose second field is not blank produces
            ' lines. Any other reply leaves StreetColl empty, so the search ends with "No
            ' intersections found!".
            Parts = s.Split(Divisor)
            If Parts.Length > 1 Then
                If Parts(0) = "OK" Then
                    If Parts(1).Trim.Length > 0 Then
                        For i = 1 To Parts.Length - 1
                            Item = New PolyMap.MapLine(Parts(i))
                            ' The street name keeps its first two colon-separated fields, so
                            ' "A:B:C" becomes "A:B". Each record name must contain at least one
                            ' colon, or index 1 throws.
                            Item.Name = Item.Name.Split(":")(0) & ":" & Item.Name.Split(":")(1)
                            StreetColl.Add(Item)
                            StreetNames.Add(Item.Name)
                        Next i
                    End If
                End If
            End If

            m_QMAP.m_abbr.abbr(Me.Cross.Text)
            If sender Is Me.btnFindIntersect Then
                s = Me.m_AppData.m_Lanletra.GetCommand( _
                    String.Concat("QMBulk;searchshapes;" & Me.State.Text, _
                                  ";", Me.County.Text, _
                                  ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fullname='" & m_QMAP.m_abbr.ful.Replace("'", "''"), _
                                  "';True"), True)
            Else
                s = Me.m_AppData.m_Lanletra.GetCommand( _
                    String.Concat("QMBulk;searchshapes;" & Me.State.Text, _
                                  ";", Me.County.Text, _
                                  ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fename='" & m_QMAP.m_abbr.nme.Replace("'", "''"), _
                                  "';True"), True)
            End If
            Parts = s.Split(Divisor)
            If Parts.Length > 1 Then
                If Parts(0) = "OK" Then
                    If Parts(1).Trim.Length > 0 Then
                        For i = 1 To Parts.Length - 1
                            Item2 = New PolyMap.MapLine(Parts(i))
                            Item2.Name = Item2.Name.Split(":")(1)
                            CrossColl.Add(Item2)
                            CrossNames.Add(Item2.Name)
                        Next i
                    End If
                End If
            End If


            For Each Item In StreetColl
                For Each Item2 In CrossColl
                    ptIntersect = Item.IntersectsAt(Item2)
                    If Not ptIntersect.Points Is Nothing Then
                        ' A pair is skipped when the street's second name field equals the cross
                        ' name, ignoring case, so a road found by both searches does not intersect
                        ' itself. A pair is also skipped when Same reports the two lines alike.
                        If ((Not (IIf(Item.Name.IndexOf(":") <> -1, Item.Name.ToLower.Split(":")(1), Item.Name.ToLower) = Item2.Name.ToLower)) And (Not (Item.Same(Item2)))) Then
                            ' Pens are set for drawing. A line can be added to m_AllOfStreet or
                            ' m_AllOfCross once for each qualifying pair it belongs to.
                            Item.Pen = New Pen(Color.MediumSeaGreen, 3)
                            Me.m_QMAP.m_AllOfStreet.Add(Item)
                            Item2.Pen = New Pen(Color.Green, 3)
                            Me.m_QMAP.m_AllOfCross.Add(Item2)

                            For Each Pt In ptIntersect.Points
                                Dim Found As Boolean = False
                                ' A linear scan with Equals removes points already found through
                                ' another pair of segments.
                                For Each Pt2 In Me.m_QMAP.m_Intersection_Points
                                    If Pt2.Equals(Pt) Then
                                        Found = True
                                        Exit For
                                    End If
                                Next

                                If Not Found Then
                                    Pt.Name = IPic & ") " & Item.Name & " & " & Item2.Name
                                    Me.m_QMAP.m_Intersection_Points.Add(Pt)
                                    Intersections.Items.Add(Pt.Name)
                                    IPic = IPic + 1
                                End If
                            Next Pt
                        End If
                    End If
                Next Item2
            Next Item

            If Me.Intersections.Items.Count = 0 Then
                MsgBox("No intersections found!")
            End If
            Me.Map.Refresh()
            ' A single result is selected automatically, which fires the selection handler and
            ' zooms to it.
            If Me.Intersections.Items.Count = 1 Then
                Me.Intersections.SelectedIndex = 0
            End If
        End If

    End Sub

    Private Sub Intersections_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Intersections.SelectedIndexChanged
        Dim Pt As MapPoint
        Dim t As System.Threading.Thread

        If Me.Intersections.SelectedIndex = -1 Then Exit Sub
        ' Collection is 1-based, hence the +1 on the list index.
        Pt = Me.m_QMAP.m_Intersection_Points(Me.Intersections.SelectedIndex + 1)
        Me.m_AppData.m_Lanletra.QuickMapZoom(Me.State.Text, Me.County.Text, Pt.Y, Pt.X, Me.pnlAltitude.Text, Me.Map, Me.m_QMAP.m_MapCoords)
        Me.m_QMAP.m_FlashLn.Reset()
        Me.m_QMAP.m_FlashPt.Reset()
        ' An 8×8 ellipse is offset by 4 so that it centers on the point's pixel position in the
        ' view left by the zoom.
        Me.m_QMAP.m_FlashPt.AddEllipse(Pt.ToPixPointF(Me.m_QMAP.m_MapCoords).X - 4, Pt.ToPixPointF(Me.m_QMAP.m_MapCoords).Y - 4, 8, 8)

        ' Each selection starts a new HighLight thread.
        t = New System.Threading.Thread(AddressOf Me.HighLight)
        t.Start()

    End Sub

    ''' <summary>
    ''' This splits the label at its first colon and then at "&amp;". For example, "1) x:Main St
    ''' &amp; Oak Ave" fills Street with "Main St" and Cross with "Oak Ave". A label without ":" or
    ''' "&amp;" makes the indexing throw.
    ''' </summary>
    Private Sub btnCopyIntesection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyIntesection.Click
        If Me.Intersections.SelectedIndex = -1 Then Exit Sub

        Dim str As String = CStr(Me.Intersections.Items.Item(Me.Intersections.SelectedIndex))

        Dim ai() As String = str.Split(":")(1).Split("&")
        Me.Street.Text = ai(0).Trim
        Me.Cross.Text = ai(1).Trim
    End Sub

    ''' <summary>
    ''' Find runs a prefix "like" query ordered by name. Search uses instrshapes with a trailing
    ''' "*". Both apply Proper to the typed text.
    ''' </summary>
    Private Sub btnPlaceSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPlaceFind.Click, btnPlaceSearch.Click
        Dim s As String
        Dim c As ArrayList
        Dim Count As Integer
        Dim Pt As MapPoint

        If Me.PlaceSearch.Text.Trim.Length = 0 Then
            MsgBox("Must enter at least one character!")
            Exit Sub
        End If


        If sender Is Me.btnPlaceFind Then
            s = Me.m_AppData.m_Lanletra.GetCommand( _
                String.Concat("QMBulk;searchshapes;" & Me.State.Text, _
                              ";", Me.County.Text, _
                              ";deci;name;name like '", _
                              Proper(Me.PlaceSearch.Text).Replace("'", "''"), "%' order by name;False"), True)
        Else
            s = Me.m_AppData.m_Lanletra.GetCommand( _
                String.Concat("QMBulk;instrshapes;" & Me.State.Text, _
                              ";", Me.County.Text, _
                              ";deci;name;name;", Proper(Me.PlaceSearch.Text), "*;False;False"), True)

        End If

        Dim Divisor() As Char = {";"c}
        Dim Dummy() As String
        Dim i As Integer
        Dummy = s.Split(Divisor)
        ' An empty reply, a non-"OK" status and a blank first record all end with the same
        ' not-found message, so c is filled whenever execution reaches the sort.
        If Dummy.Length <= 1 Then
            MsgBox("Place " & Me.PlaceSearch.Text & " not found!")
            Exit Sub
        ElseIf Dummy(0) = "OK" Then
            If Dummy(1).Trim.Length > 0 Then
                c = New ArrayList

                For i = 1 To Dummy.Length - 1
                    c.Add(Dummy(i))
                Next i
            Else
                MsgBox("Place " & Me.PlaceSearch.Text & " not found!")
                Exit Sub
            End If
        Else
            MsgBox("Place " & Me.PlaceSearch.Text & " not found!")
            Exit Sub
        End If

        ' The full record strings are sorted. Their first comma field is the place name, so the
        ' numbering follows that string order.
        c.Sort()

        Me.PlaceList.Items.Clear()
        Me.PlaceList.BeginUpdate()
        ' Adding a number prefix makes each key unique, for example "1) Springfield" and "2)
        ' Springfield". Because of that, Add with a key does not throw on repeated place names.
        Me.m_QMAP.m_PlacePts = New Collection

        For Count = 0 To c.Count - 1
            Pt = New MapPoint(CStr(c(Count)))
            Pt.Name = Count + 1 & ") " & c(Count).split(",")(0)
            Pt.Brush = New SolidBrush(Color.Brown)
            Me.m_QMAP.m_PlacePts.Add(Pt, Pt.Name)
            Me.PlaceList.Items.Add(Pt.Name)
        Next Count
        Me.PlaceList.EndUpdate()

    End Sub

    Private Sub PlaceList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlaceList.SelectedIndexChanged
        Dim MapPt As MapPoint
        Dim PtF As PointF
        Dim t As System.Threading.Thread

        If Me.PlaceList.SelectedIndex = -1 Then Exit Sub
        ' m_PlacePt is one shared point. It takes the selected name, then copies X, Y and Brush
        ' from the entry with that name. If no entry matches, it keeps its previous coordinates.
        Me.m_QMAP.m_PlacePt.Name = CStr(Me.PlaceList.Items.Item(Me.PlaceList.SelectedIndex))
        For Each MapPt In Me.m_QMAP.m_PlacePts
            If Me.m_QMAP.m_PlacePt.Name = MapPt.Name Then
                Me.m_QMAP.m_PlacePt.X = MapPt.X
                Me.m_QMAP.m_PlacePt.Y = MapPt.Y
                Me.m_QMAP.m_PlacePt.Brush = MapPt.Brush
            End If
        Next MapPt

        Me.m_AppData.m_Lanletra.QuickMapZoom(Me.State.Text, Me.County.Text, Me.m_QMAP.m_PlacePt.Y, Me.m_QMAP.m_PlacePt.X, Me.pnlAltitude.Text, Me.Map, Me.m_QMAP.m_MapCoords)
        Me.m_QMAP.m_FlashLn.Reset()
        Me.m_QMAP.m_FlashPt.Reset()
        ' The pixel position is read from m_MapCoords after the zoom call, so the marker matches
        ' the view that call leaves.
        PtF = Me.m_QMAP.m_PlacePt.ToPixPointF(Me.m_QMAP.m_MapCoords)
        Me.m_QMAP.m_FlashPt.AddEllipse(PtF.X - 4, PtF.Y - 4, 8, 8)
        t = New System.Threading.Thread(AddressOf Me.HighLight)
        t.Start()

    End Sub

    ''' <summary>
    ''' At least four characters are required. The text is upper-cased for both the prefix query and
    ''' the instrshapes query.
    ''' </summary>
    Private Sub btnGridSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGridFind.Click, btnGridSearch.Click
        Dim s As String
        If Me.GridSearch.Text.Trim.Length < 4 Then
            MsgBox("Must enter at least four characters!")
            Exit Sub
        End If
        If sender Is Me.btnGridFind Then
            s = Me.m_AppData.m_Lanletra.GetCommand( _
                String.Concat("QMBulk;searchshapes;" & Me.State.Text, _
                              ";", Me.County.Text, _
                              ";grids;name;name like '", _
                              Me.GridSearch.Text.Trim.ToUpper.Replace("'", "''"), "%' order by name;False"), True)
        Else
            s = Me.m_AppData.m_Lanletra.GetCommand( _
                String.Concat("QMBulk;instrshapes;" & Me.State.Text, _
                              ";", Me.County.Text, _
                              ";grids;name;name;" & Me.GridSearch.Text.Trim.ToUpper, "*;False;True"), True)
        End If

        Dim Divisor() As Char = {";"c}
        Dim Count As Integer
        Dim Dummies As String()
        Dim i As Integer
        Dummies = s.Split(Divisor)
        If Dummies.Length <= 1 Then
            MsgBox("Grid " & Me.GridSearch.Text & " not found!")
            Exit Sub
        ElseIf Dummies(0) = "OK" Then
            If Dummies(1).Trim.Length > 0 Then
                Dim Grid As MapPoly

                ' The collection is keyed by Grid.Name, and a second record of the same name is
                ' skipped. The list text added below must equal that key for selection to find
                ' the grid.
                Me.m_QMAP.m_GridsSearched = New Collection
                For i = 1 To Dummies.Length - 1
                    Grid = New MapPoly(Dummies(i))
                    If Not Me.m_QMAP.m_GridsSearched.Contains(Grid.Name) Then
                        Me.m_QMAP.m_GridsSearched.Add(Grid, Grid.Name)
                    End If
                Next i
            Else
                MsgBox("Grid " & Me.GridSearch.Text & " not found!")
                Exit Sub
            End If
        Else
            MsgBox("Grid " & Me.GridSearch.Text & " not found!")
            Exit Sub
        End If

        Me.GridList.Items.Clear()
        Me.GridList.BeginUpdate()
        ' Names come from each record's first comma field. IndexOf keeps only one entry per name,
        ' mirroring the key check on the collection above.
        For Count = 1 To Dummies.Length - 1
            If Me.GridList.Items.IndexOf(Dummies(Count).Split(",")(0)) = -1 Then
                Me.GridList.Items.Add(Dummies(Count).Split(",")(0))
            End If
        Next
        Me.GridList.EndUpdate()

    End Sub

    ''' <summary>
    ''' This handler serves both grid lists. The selected text is used as a key into m_GridsSelected
    ''' or m_GridsSearched, depending on which list raised the event, so each list's text must equal
    ''' its collection's keys.
    ''' </summary>
    Private Sub GridList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridList.SelectedIndexChanged, lstGridsSelected.SelectedIndexChanged
        Dim s As String
        Dim Grid As MapPoly
        Dim Extent As MapRect
        Dim cbo As ListBox
        Dim t As System.Threading.Thread

        If sender.SelectedIndex = -1 Then Exit Sub

        cbo = CType(sender, ListBox)
        s = cbo.Items(sender.selectedindex)
        If sender Is Me.lstGridsSelected Then
            Grid = CType(Me.m_QMAP.m_GridsSelected(s), MapPoly)
        Else
            Grid = CType(Me.m_QMAP.m_GridsSearched(s), MapPoly)
        End If

        ' The map recenters on the grid extent's center at the current altitude. The grid outline,
        ' converted to pixels in the new view, goes into m_FlashLn.
        Extent = Grid.Extent()

        Me.m_AppData.m_Lanletra.QuickMapZoom(Me.State.Text, Me.County.Text, Extent.Center.Y, Extent.Center.X, Me.pnlAltitude.Text, Me.Map, Me.m_QMAP.m_MapCoords)
        Me.m_QMAP.m_FlashLn.Reset()
        Me.m_QMAP.m_FlashPt.Reset()
        Me.m_QMAP.m_FlashLn.AddPolygon(Grid.ToMapPoints.ToPixPointF(Me.m_QMAP.m_MapCoords))
        t = New System.Threading.Thread(AddressOf Me.HighLight)
        t.Start()
        Me.Map.Refresh()

    End Sub

    ''' <summary>
    ''' Exchanges the street and cross-street text, which changes which road gets the two-field name
    ''' treatment in the intersection search.
    ''' </summary>
    Private Sub btnSwap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSwap.Click
        Dim t As String

        t = Me.Street.Text
        Me.Street.Text = Me.Cross.Text
        Me.Cross.Text = t

    End Sub

    ''' <summary>
    ''' The list and its keyed collection are cleared together so that lookups by list text stay
    ''' valid. The refresh removes the drawn grids.
    ''' </summary>
    Private Sub btnGridsSelectedClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGridsSelectedClear.Click
        Me.lstGridsSelected.Items.Clear()
        Me.m_QMAP.m_GridsSelected = New Collection
        Me.Map.Refresh()
    End Sub

    Private Sub btnGridAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGridAdd.Click
        Dim sBid As String
        Dim s As String
        ' Semicolons are removed because they separate fields in the command string.
        sBid = InputBox("Enter a grid name to add (ex: 00n000w00ne)").Trim.ToUpper.Replace(";", "")
        If sBid.Length = 0 Then Exit Sub

        ' The duplicate test uses StartsWith. For example, entering "00N" is refused when
        ' "00N000W00NE" is already listed.
        For Each s In Me.lstGridsSelected.Items
            If s.StartsWith(sBid) Then
                MsgBox("Grid already in list!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Next s

        Me.m_QMAP.m_AreaSelected = New Collection

        If sBid.Trim.Length > 0 Then
            Dim c As Lanletra
            Dim Dummie As Object
            Dim Dummies() As String
            Dim i As Integer
            Dim Grid As MapPoly
            Dim EX As Exception
            c = m_AppData.m_Lanletra

            ' The query asks for an exact name match.
            Dummie = c.GetCommand("QMBulk;searchshapes;" & Me.State.Text & ";" & Me.County.Text & ";grids;name;name='" & sBid.Replace("'", "''") & "';False", True)

            Dummies = Dummie.Split(";")
            ' Each returned record is added with an orange outline and a 20% orange hatch.
            If Dummies.Length > 1 AndAlso Dummies(0) = "OK" AndAlso Dummies(1).Trim.Length > 0 Then
                For i = 1 To Dummies.Length - 1
                    Grid = New MapPoly(Dummies(i))
                    Grid.Pen = New Pen(Color.Orange, 3)
                    Grid.HatchBrush = New HatchBrush(HatchStyle.Percent20, Color.Orange, Color.Transparent)
                    Try
                        ' A repeated key makes Collection.Add throw before the list add runs. The
                        ' warning is then shown, and the list and collection stay aligned.
                        Me.m_QMAP.m_GridsSelected.Add(Grid, Grid.Name)
                        Me.lstGridsSelected.Items.Add(Grid.Name)
                    Catch EX
                        MsgBox("Warning, this grid (" & Grid.Name & ") is a duplicate.  Selected grids(s) may appear incorrectly.", MsgBoxStyle.Exclamation)
                    End Try

                Next i
                Me.Map.Refresh()
            Else
                MsgBox("Grid " & sBid & " was not found!  Check character spacing.", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub

End Class
