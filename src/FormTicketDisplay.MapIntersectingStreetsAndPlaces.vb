' Lets the ticket form find intersections, places and cross streets by sending semicolon-delimited
' "QMBulk" commands through m_AppData.m_Lanletra.GetCommand and parsing replies whose first field
' must be "OK" and whose later fields each describe one shape. InterStreet takes a clicked point
' to the nearest road, gathers every segment of that road inside the current view, and tests them
' against crossing roads to fill m_QMAP's intersection collections and the Intersections list.
' GetPlace draws the place or mcds polygon under a point, with its holes. btnFindCross_Click fills
' Streets and m_QMAP.m_StreetsList under the same display keys, and Streets_Click later uses those
' keys to zoom to a street and flash it.
Option Strict Off
Option Explicit On
Imports TicketSearch.PolyMap

Partial Public Class FormTicketDisplay
	Inherits System.Windows.Forms.Form

	Private Sub InterStreet(ByRef near As PolyMap.MapPoint)

		' CDbl throws if the altitude panel text is not numeric, so this guard relies on that
		' panel always holding a number.
		If CDbl(Me.pnlAltitude.Text) > 5000 Then
			MsgBox("Must be at map zoom level 5 or lower to display intersecting streets", MsgBoxStyle.Exclamation, Nothing)
			Exit Sub
		End If


		' The buffered circle around the click is the search area for the first query, and it is
		' outlined in yellow on screen as feedback.
		Dim near_poly As PolyMap.MapPoly = _
				(New PolyMap.MapPoint(near, "")).Buffer(0.0946969696969697, True)

		Using g As Graphics = Map.CreateGraphics, yellow_pen As New System.Drawing.Pen(Color.Yellow, 1)
			g.DrawPolygon(yellow_pen, near_poly.Parts.Part(0).ToPixPointF(m_QMAP.m_MapCoords))
		End Using

		Dim result_shape As String, name As String = ""

		result_shape = m_AppData.m_Lanletra.GetCommand("QMBulk;intersectshapes;" & Me.State.Text & ";" & Me.County.Text & ";roads;fullname:fraddl:toaddl:fraddr:toaddr;;" & near_poly.ToString & ";0;True", True)
		Dim vals As String() = result_shape.Split(";")

		If vals.Length <= 1 OrElse vals(0) <> "OK" OrElse vals(1).Trim.Length <= 0 Then
			MsgBox("No nearby street(s) found!")

			Exit Sub
		End If

		Dim sl As PolyMap.MapLine
		Dim name_line As PolyMap.MapLine = Nothing
		' Starting at 999 lets any returned segment nearer than 999 miles replace it; if none is
		' nearer, name_line stays Nothing.
		Dim min_dist As Double = 999
		For i As Integer = 1 To vals.Length - 1
			sl = New PolyMap.MapLine(vals(i))
			Dim neardist As Double = sl.DistanceToInMiles(near)
			If neardist < min_dist Then
				min_dist = neardist
				name_line = sl
			End If
		Next

		Me.pnlInfo.Text = ""


		If Not (name_line Is Nothing) Then
			Me.pnlInfo.Text = name_line.Name
			m_QMAP.m_FlashLn.Reset()
			m_QMAP.m_FlashPt.Reset()
			m_QMAP.m_FlashLn.AddLines(name_line.ToMapPoints.ToPixPointF(m_QMAP.m_MapCoords))
			Dim t As New Threading.Thread(AddressOf HighLight)
			t.Start()
		End If

		' The second colon-separated field of the line's Name is used as the street's full name
		' here and in both filters below.
		name = name_line.Name.Split(":")(1).Trim.ToLower
		If name.Length = 0 Or name = "noname" Or name = "no name" Then
			Exit Sub
		End If


		' The bounds go in Top, Bottom, Left, Right order. Single quotes are doubled so a name
		' such as O'Neil stays one literal in the filter.
		result_shape = m_AppData.m_Lanletra.GetCommand("QMBulk;getshapes;" & Me.State.Text & ";" & Me.County.Text & ";roads;fullname;fullname='" & name_line.Name.Split(":")(1).Replace("'", "''") & "';" & m_QMAP.m_MapCoords.Top & ";" & m_QMAP.m_MapCoords.Bottom & ";" & m_QMAP.m_MapCoords.Left & ";" & m_QMAP.m_MapCoords.Right & ";True", True)
		vals = result_shape.Split(";")

		If vals.Length > 1 Then
			If vals(0) <> "OK" Then
				Exit Sub
			End If
			If vals(1).Trim.Length <= 0 Then
				Exit Sub
			End If
			Dim result_list As ArrayList = New ArrayList
			Dim l As PolyMap.MapLine
			For i As Integer = 1 To vals.Length - 1
				result_list.Add((New PolyMap.MapLine(vals(i))))
			Next

			Dim win0 As New PolyMap.MapPoly

			For Each l In result_list
				' Each segment is widened slightly and added as its own part. The convex hull of
				' all parts, clipped to the view rectangle, becomes one search window covering the
				' whole street on screen.
				win0.Parts.Add(l.Buffer(0.005681818181818182, False).ToMapPoints)
			Next
			win0 = win0.ToMapPoints.ConvexHull.Simplify(0.00005)

			win0 = win0.Intersection(New PolyMap.MapRect(m_QMAP.m_MapCoords.Top, m_QMAP.m_MapCoords.Bottom, m_QMAP.m_MapCoords.Left, m_QMAP.m_MapCoords.Right, "").ToPolygon)

			' Asks for every other named road crossing that window, so the street cannot be
			' matched against itself.
			result_shape = m_AppData.m_Lanletra.GetCommand("QMBulk;intersectshapes;" & Me.State.Text & ";" & Me.County.Text & ";roads;fullname;fullname<>'" & name_line.Name.Split(":")(1).Replace("'", "''") & "' and fullname<>'';" & win0.ToString & ";0;False", True)
			vals = result_shape.Split(";")

			If vals.Length > 1 Then
				If vals(0) <> "OK" Then
					Exit Sub
				End If
				If vals(1).Trim.Length <= 0 Then
					Exit Sub
				End If
				Dim lst As New ArrayList
				For i As Integer = 1 To vals.Length - 1
					lst.Add(New PolyMap.MapLine(vals(i)))

				Next
				Me.Intersections.Items.Clear()
				m_QMAP.m_Intersection_Points = New Collection
				m_QMAP.m_AllOfStreet = New Collection
				m_QMAP.m_AllOfCross = New Collection

				' Every street segment is tested against every candidate, so cost grows with the
				' product; for example 1000 × 600 = 600000 pairs triggers the prompt.
				If result_list.Count * lst.Count > 500000 Then
					If MsgBox("Warning! This will take a while to process.  Do you want to continue?", MsgBoxStyle.YesNo, Nothing) <> MsgBoxResult.Yes Then
						Exit Sub
					End If
				End If

				Cursor.Current = Cursors.WaitCursor


				Dim pts As PolyMap.MapPoints
				Dim pt As PolyMap.MapPoint
				Dim cnt As Integer = 0
				Dim list As New SortedList
				For Each l1 As PolyMap.MapLine In result_list
					For Each l2 As PolyMap.MapLine In lst

						' A Nothing Points array means the two lines do not cross; otherwise each
						' crossing point is returned.
						pts = l1.IntersectsAt(l2)
						If Not pts.Points Is Nothing Then

							l1.Pen = New System.Drawing.Pen(Color.Red, 3)
							m_QMAP.m_AllOfStreet.Add(l1)
							l2.Pen = New System.Drawing.Pen(Color.Green, 3)
							m_QMAP.m_AllOfCross.Add(l2)
							For Each pt In pts.Points
								Dim found As Boolean = False
								For Each p As PolyMap.MapPoint In m_QMAP.m_Intersection_Points

									' A point is skipped when an equal point is already stored
									' under a name that contains this cross street's name. This
									' keeps one entry where adjoining segments share a crossing
									' vertex.
									If p.Equals(pt) And p.Name.IndexOf(l2.Name) > -1 Then
										found = True
										Exit For
									End If

								Next
								If Not found Then
									' The tab and running counter keep SortedList keys unique,
									' because Add throws on a duplicate key when one pair of
									' streets meets twice. Sorting on the key orders entries by
									' street names.
									pt.Name = l1.Name & " & " & l2.Name & vbTab & cnt
									list.Add(pt.Name, pt)
									m_QMAP.m_Intersection_Points.Add(pt)
									cnt += 1
								End If
							Next
						End If
					Next
				Next


				Cursor.Current = Cursors.Default


				cnt = 1

				' The collection is rebuilt in sorted order so that its index matches the position
				' of each entry in the Intersections list box.
				m_QMAP.m_Intersection_Points = New Collection

				Dim v As Object
				Dim enm As IDictionaryEnumerator = list.GetEnumerator

				While enm.MoveNext
					v = enm.Current
					pt = v.value
					m_QMAP.m_Intersection_Points.Add(pt)
					' Only the part before the tab is shown, which hides the uniqueness counter.
					Me.Intersections.Items.Add(cnt & ") " & pt.Name.Split(vbTab)(0))
					cnt = cnt + 1
				End While
				If Me.Intersections.Items.Count = 0 Then
					MsgBox("No intersections found!")
				End If

				' Switches to the tab page named tabIntersection so the results are visible.
				For i As Integer = 0 To Me.TabControl1.TabPages.Count - 1
					If Me.TabControl1.TabPages(i).Name = "tabIntersection" Then
						Me.TabControl1.SelectedIndex = i
						Exit For
					End If
				Next
				Me.Map.Refresh()

			End If
		End If

	End Sub

	''' <summary>
	''' Looks for a places record inside a tiny box around the point, then falls back to mcds.
	''' is_place remembers which layer matched, so the shape search uses the same layer.
	''' </summary>
	Private Sub GetPlace(ByVal point As PolyMap.MapPoint)
		If Map.Image Is Nothing Then Exit Sub
		Dim result_shape As String, is_place As Boolean = True

		result_shape = m_AppData.m_Lanletra.GetCommand("QMBulk;getattribs;" & Me.State.Text & ";" & Me.County.Text & ";places;name;name<>'';" & point.Y + 0.000001 & ";" & point.Y - 0.000001 & ";" & point.X - 0.000001 & ";" & point.X + 0.000001 & ";False", True)
		Dim vals As String() = result_shape.Split(";")
		If vals.Length <= 1 OrElse vals(0) <> "OK" OrElse vals(1).Trim.Length <= 0 Then
			result_shape = m_AppData.m_Lanletra.GetCommand("QMBulk;getattribs;" & Me.State.Text & ";" & Me.County.Text & ";mcds;name;name<>'';" & point.Y + 0.000001 & ";" & point.Y - 0.000001 & ";" & point.X - 0.000001 & ";" & point.X + 0.000001 & ";False", True)
			vals = result_shape.Split(";")
			is_place = False
		End If
		If vals.Length <= 1 OrElse vals(0) <> "OK" OrElse vals(1).Trim.Length <= 0 Then
			MsgBox("No place found for that point!")
			Exit Sub
		End If

		Me.pnlInfo.Text = ""
		If vals.Length >= 2 Then
			If is_place Then
				result_shape = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & Me.State.Text & ";" & Me.County.Text & ";places;name;name='" & vals(1).Replace("'", "''") & "';False", True)
			Else
				result_shape = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & Me.State.Text & ";" & Me.County.Text & ";mcds;name;name='" & vals(1).Replace("'", "''") & "';False", True)
			End If
			vals = result_shape.Split(";")


			If vals.Length > 1 Then
				If vals(0) <> "OK" Then
					Exit Sub
				End If
				If vals(1).Trim.Length <= 0 Then
					Exit Sub
				End If

				Dim it As Integer

				Dim g As Graphics = Map.CreateGraphics

				' Refresh repaints the control synchronously, clearing earlier overlays before the
				' outlines below are drawn on it.
				Map.Refresh()
				For it = 1 To vals.Length - 1
					Dim inners As New ArrayList
					Dim outers As New ArrayList
					Dim pm1 As PolyMap.MapPoly = New PolyMap.MapPoly(vals(it))
					pm1 = pm1.Simplify(0.0002)

					pnlInfo.Text = pm1.Name
					Dim x As Integer, y As Integer
					' A part that lies inside any other part of the same polygon is treated as a
					' hole; every other part is an outer ring.
					For x = 0 To pm1.Parts.Count - 1
						Dim hole As Boolean = False
						For y = 0 To pm1.Parts.Count - 1
							If x <> y And pm1.Parts.Part(y).Contains(pm1.Parts.Part(x)) Then
								inners.Add(pm1.Parts.Part(x))
								hole = True
								Exit For
							End If
						Next
						If Not hole Then
							outers.Add(pm1.Parts.Part(x))
						End If
					Next
					Dim pf As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
					Dim pts As PolyMap.MapPoints
					Dim pt_arr As Drawing.PointF()
					For Each pts In outers
						pt_arr = pts.ToPixPointF(m_QMAP.m_MapCoords)
						' Fewer than three pixel points cannot form a polygon, so such rings are
						' left out of the path.
						If pt_arr.Length > 2 Then
							pf.AddPolygon(pt_arr)
						End If
					Next
					Dim place_area As Region = New Region(pf)
					Dim outer_pf As Drawing2D.GraphicsPath = pf

					pf = New Drawing2D.GraphicsPath

					For Each pts In inners
						pt_arr = pts.ToPixPointF(m_QMAP.m_MapCoords)
						If pt_arr.Length > 2 Then
							pf.AddPolygon(pt_arr)
						End If
					Next
					' The Xor with the hole rings removes them from the filled region, so holes
					' inside an outer ring stay unhatched while their outlines are still drawn.
					place_area.Xor(pf)
					Using red_pen As New Pen(Color.Red, 3), hatch As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent10, Color.Red, Color.Transparent)
						g.DrawPath(red_pen, outer_pf)
						g.DrawPath(red_pen, pf)
						g.FillRegion(hatch, place_area)
					End Using
					place_area.Dispose()
					outer_pf.Dispose()
					pf.Dispose()
				Next
				g.Dispose()


			End If


			Exit Sub

		Else
			Me.pnlInfo.Text = "<No Place>"

		End If


	End Sub

	Private Sub btnFindCross_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFindCross.Click
		If Me.Cross.Text.Trim.Length = 0 Then
			MsgBox("Must have a cross street!")
			Exit Sub
		End If

		Dim vals As String()
		' abbr fills m_abbr.ful and m_abbr.nme from the typed text. The first search matches
		' fullname against ful, and the fallback matches fename against nme.
		Me.m_QMAP.m_abbr.abbr(Me.Cross.Text)

		Dim result_shape As String = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & Me.State.Text & ";" & Me.County.Text & ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fullname='" & m_QMAP.m_abbr.ful.Replace("'", "''") & "';-1", True)
		vals = result_shape.Split(";")

		If vals.Length <= 1 OrElse vals(0) <> "OK" OrElse vals(1).Trim.Length <= 0 Then
			MsgBox(Me.m_QMAP.m_abbr.Proper(Me.Cross.Text) & " not found, trying " & Me.m_QMAP.m_abbr.nme)

			result_shape = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & Me.State.Text & ";" & Me.County.Text & ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fename='" & m_QMAP.m_abbr.nme.Replace("'", "''") & "';True", True)
			vals = result_shape.Split(";")


			If vals.Length <= 1 OrElse vals(0) <> "OK" OrElse vals(1).Trim.Length <= 0 Then
				MsgBox(m_QMAP.m_abbr.nme & " not found, try using Search")
				Exit Sub
			End If

		End If


		Dim list As New ArrayList
		Dim i As Integer
		For i = 1 To vals.Length - 1
			list.Add(vals(i))
		Next
		' The raw records are sorted as strings before numbering, so list positions follow that
		' order.
		list.Sort()

		Me.Streets.Items.Clear()
		Me.Streets.BeginUpdate()

		m_QMAP.m_StreetsList = New Collection
		Dim vn As PolyMap.MapLine
		For i = 0 To list.Count - 1

			vn = New PolyMap.MapLine(CStr(list.Item(i)))
			' The number prefix makes each display name unique. That matters because it doubles as
			' the collection key that Streets_Click uses for lookup.
			vn.Name = i + 1 & ") " & list.Item(i).Split(",")(0)
			m_QMAP.m_StreetsList.Add(vn, vn.Name)
			Me.Streets.Items.Add(vn.Name)
		Next
		Me.Streets.EndUpdate()

	End Sub


	''' <summary>
	''' The four copy buttons share this handler. The first pair reads Streets and the second pair
	''' reads Streets2, and Street or Cross receives the text after the first colon of the selected
	''' item.
	''' </summary>
	Private Sub btnCopyStreet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyStreet.Click, btnCopyCross.Click, btnCopyStreet2.Click, btnCopyCross2.Click

		Dim s As String
		If sender Is Me.btnCopyStreet Or sender Is Me.btnCopyCross Then
			If Me.Streets.SelectedIndex = -1 Then Exit Sub
			s = Me.Streets.Items(Me.Streets.SelectedIndex)
		Else
			If Me.Streets2.SelectedIndex = -1 Then Exit Sub
			s = Me.Streets2.Items(Me.Streets2.SelectedIndex)
		End If

		Dim v As String() = s.Split(":")

		If sender Is Me.btnCopyStreet Or sender Is Me.btnCopyStreet2 Then
			Street.Text = v(1)
		Else
			Cross.Text = v(1)

		End If
	End Sub

	Private Sub Streets_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Streets.Click, Streets2.Click
		Dim str As String
		Dim l As MapLine
		If sender Is Me.Streets Then
			If Streets.SelectedIndex = -1 Then Exit Sub
			str = Me.Streets.Items(Streets.SelectedIndex)
			' The displayed text is the key the list was filled with, so the selection maps
			' straight to its MapLine.
			l = m_QMAP.m_StreetsList.Item(str)
		Else
			If Streets2.SelectedIndex = -1 Then Exit Sub
			str = Me.Streets2.Items(Streets2.SelectedIndex)
			l = m_QMAP.m_Streets2List.Item(str)
		End If
		If l Is Nothing Then Exit Sub
		Dim bnds As MapRect = l.Extent(Nothing)

		' Recentres on the middle of the street's extent at the current altitude. The pixel points
		' are computed after this call, so the flash uses the refreshed coordinates.
		m_AppData.m_Lanletra.QuickMapZoom(Me.State.Text, Me.County.Text, bnds.Center.Y, bnds.Center.X, Me.pnlAltitude.Text, Me.Map, m_QMAP.m_MapCoords)
		m_QMAP.m_Highlighted = New Collection
		m_QMAP.m_Highlighted.Add(l)
		m_QMAP.m_FlashLn.Reset()
		m_QMAP.m_FlashPt.Reset()
		m_QMAP.m_FlashLn.AddLines(l.ToMapPoints.ToPixPointF(m_QMAP.m_MapCoords))
		' HighLight runs on its own thread against m_FlashLn, which was just reset and loaded, so
		' the flash shows only this street.
		Dim t As New Threading.Thread(AddressOf HighLight)
		t.Start()


	End Sub


	''' <summary>
	''' Without an image the map shows a centred status message in place of the map. The refresh
	''' button is centred horizontally at (Top+Bottom)/1.5; for example, Top 0 and Bottom 600 put it
	''' at 400.
	''' </summary>
	Private Sub Map_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Map.Paint
		If Me.Map.Image Is Nothing Then
			Dim s As String
			If Me.btnRefreshMap.Visible Then
				Me.btnRefreshMap.Left = Me.Map.Left + Me.Map.Width / 2 - Me.btnRefreshMap.Width / 2
				Me.btnRefreshMap.Top = (Me.Map.Top + Me.Map.Bottom) / 1.5
				s = "Map Image Resized: Click Refresh To Redraw Map"
			Else
				s = "No Map Image Loaded"
			End If
			Dim f As New Font("Courier New", 12, FontStyle.Bold, GraphicsUnit.Point)
			Dim sz As SizeF = e.Graphics.MeasureString(s, f)
			e.Graphics.DrawString(s, f, SystemBrushes.Info, (Me.Map.Width - sz.Width) / 2, (Me.Map.Height - sz.Height) / 2)
			f.Dispose()
		Else
			RENDER_MAP(e.Graphics)
		End If
	End Sub
End Class
