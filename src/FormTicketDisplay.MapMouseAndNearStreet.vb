' Tracks the mouse over the map picture box for two interactive modes, distance measuring and
' rubber-band zooming, and finds the street nearest a map point. Pixel positions become latitude
' and longitude through the shared scale in m_QMAP.m_MapCoords. Temporary outlines are drawn with
' DrawXorLine, and their endpoints are kept on stacks (m_LastLine, m_ZoomLast) so the next event
' can redraw them to clear them before drawing new ones; MouseMove pushes in the reverse of the
' order that both handlers pop. MouseUp turns the final zoom box into an altitude and center for
' QuickMapZoom. NearStreet queries roads around a point, highlights the closest one on a separate
' thread, and builds address-range labels in m_QMAP.m_Blocks for each block of that street.
Imports TicketSearch.PolyMap
Imports [Shared]
Imports System.Threading

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

#End Region

    ''' <summary>
    ''' Runs on every move: it always updates the latitude and longitude panels, then either redraws
    ''' the measuring line and totals or redraws the aspect-locked zoom box.
    ''' </summary>
    Private Sub Map_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Map.MouseMove
        If Map.Image Is Nothing Then Exit Sub
        Dim y As Double
        Dim x As Double
        ' Pixel Y grows downward, so latitude subtracts; e.g. Left -80.0, XtoLon 0.0001, e.X 200
        ' gives -79.98, and Top 40.0, YtoLat 0.0001, e.Y 100 gives 39.99.
        x = m_QMAP.m_MapCoords.Left + e.X * m_QMAP.m_MapCoords.XtoLon
        y = m_QMAP.m_MapCoords.Top - e.Y * m_QMAP.m_MapCoords.YtoLat
        pnlLat.Text = Format(y, "##.#####0")
        pnlLong.Text = Format(x, "###.#####0")

        If m_QMAP.m_DistanceOn Then
            Dim miles As Single
            Dim segment As MapLineSegment
            Dim line As Point
            Dim startpt As Point
            Dim i As Integer
            ' Nothing is drawn until at least one point has been clicked.
            If m_QMAP.m_Distances.Count > 0 Then
                ' Pairs are pushed start then end, so each pop yields the end first; redrawing the
                ' old line clears it.
                Do While m_QMAP.m_LastLine.Count > 0
                    line = CType(m_QMAP.m_LastLine.Pop(), Point)
                    startpt = CType(m_QMAP.m_LastLine.Pop(), Point)
                    DrawXorLine(Map, startpt, line)
                Loop
                ' Collection indexes start at 1, so Item(Count) is the last clicked point, the
                ' anchor of the live segment.
                startpt = CType(m_QMAP.m_Distances.Item(m_QMAP.m_Distances.Count), Point)
                ' The current cursor position is read instead of e.X and e.Y.
                line.X = Map.PointToClient(Control.MousePosition).X
                line.Y = Map.PointToClient(Control.MousePosition).Y
                DrawXorLine(Map, startpt, line)
                m_QMAP.m_LastLine.Push(startpt)
                m_QMAP.m_LastLine.Push(line)
                segment = New MapLineSegment(startpt, line, m_QMAP.m_MapCoords)
                ' Each segment is rounded to three decimals before adding; feet are miles times
                ' 5280, so 0.125 mi shows as 660 ft.
                miles = Math.Round(segment.LengthInMiles, 3)
                pnlInfo.Text = "Segment= " & Format(miles, "#0.00") & " mi " & Format(miles * 5280, "##,##0") & " ft"
                If m_QMAP.m_Distances.Count > 1 Then
                    ' The total adds each fixed segment between clicked points i and i+1 to the
                    ' live segment, so three clicked points add two fixed segments.
                    For i = 1 To m_QMAP.m_Distances.Count - 1
                        segment = New MapLineSegment(CType(m_QMAP.m_Distances.Item(i), Point), CType(m_QMAP.m_Distances.Item(i + 1), Point), m_QMAP.m_MapCoords)
                        miles = miles + Math.Round(segment.LengthInMiles, 3)
                    Next i
                    With pnlInfo
                        .Text = .Text & "  Total= " & Format(miles, "#0.00") & " mi " & Format(miles * 5280, "##,##0") & " ft"
                    End With
                End If
                If m_QMAP.m_Distances.Count > 1 Then
                    For i = 1 To m_QMAP.m_Distances.Count - 1
                        startpt = CType(m_QMAP.m_Distances.Item(i), Point)
                        line = CType(m_QMAP.m_Distances.Item(i + 1), Point)
                        ' The fixed segments are redrawn in yellow on m_pDraw on each move, not
                        ' only when a point is added.
                        Using yellowPen As New Pen(Color.Yellow, 3)
                            m_QMAP.m_pDraw.DrawLine(yellowPen, startpt, line)
                        End Using
                    Next i
                End If

                Return
            End If
        ElseIf m_QMAP.m_Zooming Then
            Dim pt As Point
            Dim c1 As Point
            Dim c2 As Point
            Dim c3 As Point
            Dim c4 As Point
            ' Corners were pushed c4 to c1, so popping returns c1 first.
            If m_QMAP.m_ZoomLast.Count > 0 Then
                c1 = CType(m_QMAP.m_ZoomLast.Pop, Point)
                c2 = CType(m_QMAP.m_ZoomLast.Pop, Point)
                c3 = CType(m_QMAP.m_ZoomLast.Pop, Point)
                c4 = CType(m_QMAP.m_ZoomLast.Pop, Point)
                DrawXorLine(Map, c1, c2)
                DrawXorLine(Map, c2, c3)
                DrawXorLine(Map, c3, c4)
                DrawXorLine(Map, c4, c1)
            End If

            pt.X = Map.PointToClient(Control.MousePosition).X
            pt.Y = Map.PointToClient(Control.MousePosition).Y

            ' Locks the box to the map's aspect ratio: the X offset is the absolute Y offset times
            ' Width/Height, with the sign of the X drag. On a 400x300 map starting at (100,100), a
            ' cursor at (180,160) or (20,160) gives X 180 or 20; with no X movement the sign is 0
            ' and X stays at the start.
            pt.X = (pt.Y - m_QMAP.m_ZoomStart.Y) * (Map.Width / Map.Height) * Math.Sign(pt.Y - m_QMAP.m_ZoomStart.Y) * Math.Sign(pt.X - m_QMAP.m_ZoomStart.X) + m_QMAP.m_ZoomStart.X
            ' Corner order depends on whether the drag goes down or up from the start point, and
            ' c1 is always the start point.
            If pt.Y >= m_QMAP.m_ZoomStart.Y Then
                c1 = m_QMAP.m_ZoomStart
                c2 = New Point(pt.X, m_QMAP.m_ZoomStart.Y)
                c3 = pt
                c4 = New Point(m_QMAP.m_ZoomStart.X, pt.Y)
            Else
                c1 = m_QMAP.m_ZoomStart
                c2 = New Point(m_QMAP.m_ZoomStart.X, pt.Y)
                c3 = pt
                c4 = New Point(pt.X, m_QMAP.m_ZoomStart.Y)
            End If

            ' Corners are clamped to the picture bounds so the outline stays on the map.
            If c1.X < 0 Then c1.X = 0
            If c2.X < 0 Then c2.X = 0
            If c3.X < 0 Then c3.X = 0
            If c4.X < 0 Then c4.X = 0
            If c1.X > Map.Width Then c1.X = Map.Width
            If c2.X > Map.Width Then c2.X = Map.Width
            If c3.X > Map.Width Then c3.X = Map.Width
            If c4.X > Map.Width Then c4.X = Map.Width

            If c1.Y < 0 Then c1.Y = 0
            If c2.Y < 0 Then c2.Y = 0
            If c3.Y < 0 Then c3.Y = 0
            If c4.Y < 0 Then c4.Y = 0
            If c1.Y > Map.Height Then c1.Y = Map.Height
            If c2.Y > Map.Height Then c2.Y = Map.Height
            If c3.Y > Map.Height Then c3.Y = Map.Height
            If c4.Y > Map.Height Then c4.Y = Map.Height

            DrawXorLine(Map, c1, c2)
            DrawXorLine(Map, c2, c3)
            DrawXorLine(Map, c3, c4)
            DrawXorLine(Map, c4, c1)

            m_QMAP.m_ZoomLast.Push(c4)
            m_QMAP.m_ZoomLast.Push(c3)
            m_QMAP.m_ZoomLast.Push(c2)
            m_QMAP.m_ZoomLast.Push(c1)

            ' The zoom cursor is picked only once per drag, while the cursor is still the default:
            ' left button zooms in, any other button zooms out.
            If Map.Cursor.Equals(Cursors.NoMove2D) Then
                If e.Button = MouseButtons.Left Then
                    Map.Cursor = New Cursor(Me.GetType, "curZoomIn.cur")
                Else
                    Map.Cursor = New Cursor(Me.GetType, "curZoomOut.cur")
                End If
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Finishes a zoom drag and converts the last box into a new altitude and center.
    ''' </summary>
    Private Sub Map_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Map.MouseUp
        If Map.Image Is Nothing Then Exit Sub
        If m_QMAP.m_Zooming Then
            ' Restoring NoMove2D lets the next drag's MouseMove pick the zoom cursor again.
            Map.Cursor = Cursors.NoMove2D
            '-------------------------------------------------------------------------------------
            '----------- ZOOMING XOR LINE STARTS - End zooming -----------------
            '-------------------------------------------------------------------------------------
            m_QMAP.m_Zooming = False
            Dim Square As MapPoints
            Dim zm As Integer
            Dim c1 As Point
            Dim c2 As Point
            Dim c3 As Point
            Dim c4 As Point
            Dim mRect As MapRect
            Dim zoomArea As MapPoly
            ' With no box drawn the release counts as a click, and the map recenters on the cursor
            ' at the current altitude.
            If m_QMAP.m_ZoomLast.Count = 0 Then
                m_AppData.m_Lanletra.QuickMapZoom(State.Text, County.Text, m_QMAP.m_MapCoords.YpixToLat(Map.PointToClient(Control.MousePosition).Y), m_QMAP.m_MapCoords.XpixToLon(Map.PointToClient(Control.MousePosition).X), pnlAltitude.Text, Map, m_QMAP.m_MapCoords)
                Exit Sub
            End If
            If m_QMAP.m_ZoomLast.Count > 0 Then
                c1 = CType(m_QMAP.m_ZoomLast.Pop, Point)
                c2 = CType(m_QMAP.m_ZoomLast.Pop, Point)
                c3 = CType(m_QMAP.m_ZoomLast.Pop, Point)
                c4 = CType(m_QMAP.m_ZoomLast.Pop, Point)
                DrawXorLine(Map, c1, c2)
                DrawXorLine(Map, c2, c3)
                DrawXorLine(Map, c3, c4)
                DrawXorLine(Map, c4, c1)
            End If

            '-----Find the size of the square and the Center point----
            Square = New MapPoints
            ' The corners become map points, and Extent of their polygon gives the bounding
            ' rectangle in map units.
            Square.Add(New MapPoint(c1, m_QMAP.m_MapCoords))
            Square.Add(New MapPoint(c2, m_QMAP.m_MapCoords))
            Square.Add(New MapPoint(c3, m_QMAP.m_MapCoords))
            Square.Add(New MapPoint(c4, m_QMAP.m_MapCoords))
            zoomArea = New MapPoly(New MapParts(Square))
            mRect = zoomArea.Extent(Nothing)
            ' Miles become meters at 1609.344; if either side times 0.65 is under 50 m, the box
            ' counts as a click, e.g. a 0.04 mi height gives 64 m, and 64 times 0.65 is 41.6.
            If Math.Round(mRect.HeightInMiles * 1609.344) * 0.65 < 50 OrElse Math.Round(mRect.WidthInMiles * 1609.344) * 0.65 < 50 Then
                m_AppData.m_Lanletra.QuickMapZoom(State.Text, County.Text, m_QMAP.m_MapCoords.YpixToLat(Map.PointToClient(Control.MousePosition).Y), m_QMAP.m_MapCoords.XpixToLon(Map.PointToClient(Control.MousePosition).X), pnlAltitude.Text, Map, m_QMAP.m_MapCoords)
                Exit Sub
            End If
            If e.Button = MouseButtons.Left Then
                ' Zooming in sets the altitude to 0.65 of the box height in meters, at least 100;
                ' a 1 mi tall box gives 1609 times 0.65, which rounds to 1046.
                zm = Math.Round(Math.Round(mRect.HeightInMiles * 1609.344) * 0.65)
                If zm < 100 Then zm = 100
            Else
                ' Zooming out grows the current altitude by itself times box-height meters over
                ' 100, e.g. 1000 with 500 m gives 6000, capped at 250000; text that is not numeric
                ' makes CDbl throw.
                zm = Math.Round(CDbl(pnlAltitude.Text) + CDbl(pnlAltitude.Text) * (mRect.HeightInMiles * 1609.344) / 100)
                If zm > 250000 Then zm = 250000
            End If
            ' QuickMapZoom reads the new altitude from the panel, so it must be written first.
            pnlAltitude.Text = CStr(zm)
            AltitudeButtonsOff()
            m_AppData.m_Lanletra.QuickMapZoom(State.Text, County.Text, mRect.Center.Y, mRect.Center.X, pnlAltitude.Text, Map, m_QMAP.m_MapCoords)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Clears the highlight on the preset altitude buttons, marks grids and parcels as not shown,
    ''' and resets the map tool buttons through the move button's handler.
    ''' </summary>
    Private Sub AltitudeButtonsOff()
        Me.btnAlt1.FlatStyle = FlatStyle.Standard
        Me.btnAlt2.FlatStyle = FlatStyle.Standard
        Me.btnAlt3.FlatStyle = FlatStyle.Standard
        Me.btnAlt4.FlatStyle = FlatStyle.Standard
        Me.btnAlt5.FlatStyle = FlatStyle.Standard
        Me.btnCounty.FlatStyle = FlatStyle.Standard
        m_QMAP.m_GridsDisplayed = False
        m_QMAP.m_ParcelsDisplayed = False
        ResetMapButtons(Me.btnMove, New System.EventArgs)
    End Sub

    Private Sub NearStreet(ByRef near As MapPoint)
        Dim good As String()
        Dim dist As Double
        Dim leastdist As Double
        Dim segment As MapLine
        Dim segm As MapLine

        ' Stops at any altitude above 5000.
        If CDbl(pnlAltitude.Text) > 5000 Then
            MsgBox("Must be at map zoom level 5 or lower to display near street", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim NearPoint As MapPoint = New MapPoint(near)
        ' Builds a buffer polygon around the point; its outline is drawn in yellow directly on the
        ' control.
        Dim Buff As MapPoly = NearPoint.Buffer(0.0946969696969697, True)
        Using g As Graphics = Map.CreateGraphics
        Using buffPen As New Pen(Color.Yellow, 1)
            g.DrawPolygon(buffPen, Buff.Parts.Part(0).ToPixPointF(m_QMAP.m_MapCoords))
        End Using

        ' The reply splits on ";" into a status followed by one road record per entry.
        good = m_AppData.m_Lanletra.GetCommand("QMBulk;intersectshapes;" & State.Text & ";" & County.Text & ";roads;fullname:fraddl:toaddl:fraddr:toaddr;;" & Buff.ToString & ";0;True", True).Split(";")
        ' The empty branch means only an OK status with a non-blank first record continues.
        If good.Length > 1 AndAlso good(0) = "OK" AndAlso good(1).Trim.Length > 0 Then
        Else
            MsgBox("No nearby street(s) found!")
            Exit Sub
        End If
        ' 999 is the starting distance, so only a road closer than that can be chosen.
        leastdist = 999
        Dim i As Integer
        For i = 1 To good.Length - 1
            segm = New MapLine(good(i))
            dist = segm.DistanceToInMiles(near)
            If dist < leastdist Then
                leastdist = dist
                segment = segm
            End If
        Next i
        pnlInfo.Text = ""
        ' The flash lists are reset and filled before HighLight starts on its own thread.
        If Not segment Is Nothing Then
            pnlInfo.Text = segment.Name
            Dim StreetThread As Thread
            m_QMAP.m_FlashLn.Reset()
            m_QMAP.m_FlashPt.Reset()
            m_QMAP.m_FlashLn.AddLines(segment.ToMapPoints.ToPixPointF(m_QMAP.m_MapCoords))
            StreetThread = New Thread(AddressOf Me.HighLight)
            StreetThread.Start()
        End If

        m_QMAP.m_Blocks = New Collection
        ' Field 1 of the chosen segment's name, trimmed and lowercased, is checked for blank or
        ' "no name" so unnamed streets get no block labels.
        Dim StreetName As String = segment.Name.Split(":")(1).Trim.ToLower
        If StreetName.Length = 0 Or StreetName = "noname" Or StreetName = "no name" Then
            Exit Sub
        End If
        ' Single quotes are doubled so the name fits inside the quoted filter.
        good = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & State.Text & ";" & County.Text & ";roads;fraddl:toaddl:fraddr:toaddr;fullname='" & segment.Name.Split(":")(1).Replace("'", "''") & "';False", True).Split(";")
        If good.Length > 1 Then
            If Not good(0) = "OK" Then
                Exit Sub
            Else
                If good(1).Trim.Length <= 0 Then Exit Sub
            End If

            Dim j As Integer
            ' Each returned record is one block of the street, and each gets its own label entry.
            For j = 1 To good.Length - 1
                Dim block As MapLine = New MapLine(good(j))
                Dim parts As String() = block.Name.Split(":")
                ' Label is the lower of fields 0 and 2 and the higher of fields 1 and 3. These
                ' compare by numeric value. For example, 100/198/101/199
                ' gives "100-199".
                Dim blocktext As String = IIf(Val(parts(0)) < Val(parts(2)), parts(0), parts(2)) & "-" & IIf(Val(parts(1)) > Val(parts(3)), parts(1), parts(3))
                Dim font As Font = New Font("Arial", 8.0, FontStyle.Bold)
                Dim mysize As New SizeF(100.0, 200.0)
                Dim myformat As New StringFormat
                Dim myLabel As BlockLabels = New BlockLabels
                Dim charsFitted As Integer
                Dim linesFilled As Integer

                myLabel.text = blocktext
                myLabel.font = font
                myLabel.brush = New SolidBrush(Color.Maroon)
                ' The label size comes from measuring the range text within a 100 by 200 layout
                ' area.
                myLabel.rect = g.MeasureString(blocktext, font, mysize, myformat, charsFitted, linesFilled)
                myLabel.fill = New SolidBrush(Color.White)
                ' The label is anchored at the block's first center point.
                myLabel.point = New MapPoint(block.Centers.Points(0))
                myLabel.line = block
                m_QMAP.m_Blocks.Add(myLabel, Nothing, Nothing, Nothing)
            Next
            ' Refresh repaints the map so the new entries in m_Blocks appear.
            Map.Refresh()
        End If
        End Using
    End Sub
End Class
