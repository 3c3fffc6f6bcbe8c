' Switches the map between tool modes, searches for a street by name and address, flashes the
' matching street, and reacts to clicks on the map. All state is shared through the mode flags and
' collections on m_QMAP. ResetMapButtons clears every flag and then sets the one chosen by the
' sender's name. Map_Click, Map_DoubleClick and Map_MouseDown read those flags to decide what a
' click means. btnFindStreet_Click queries m_Lanletra, fills the Streets list, zooms to the first
' segment whose address range holds the typed number, and starts a worker thread running
' HighLight, which marshals each DrawFlash call back to the UI thread. Resizing throws away the
' cached ortho images and blanks the map until it is refreshed.
Option Strict Off
Option Explicit On
Imports System.Web.Services
Imports TicketSearch.PolyMap
Imports TicketSearch.HelperFunc
Imports TicketSearch.AppData
Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does the same steps as FormTicketDisplay_SizeChanged. It turns off m_VginOrtho and disposes
    ''' both cached ortho bitmaps before dropping them, so their resources are released at once.
    ''' </summary>
    Private Sub Map_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        m_QMAP.m_VginOrtho = False
        If m_QMAP.m_OrthoImage IsNot Nothing Then
            m_QMAP.m_OrthoImage.Dispose()
            m_QMAP.m_OrthoImage = Nothing
        End If
        If m_QMAP.m_OrthoStreets IsNot Nothing Then
            m_QMAP.m_OrthoStreets.Dispose()
            m_QMAP.m_OrthoStreets = Nothing
        End If
        ' The map is blanked only if it was showing something, and btnRefreshMap is shown so the
        ' user can redraw it at the new size.
        If Not Map.Image Is Nothing Then
            btnRefreshMap.Visible = True
            Map.Image = Nothing
            Map.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Repeats Map_SizeChanged's steps for the form's own resize.
    ''' </summary>
    Private Sub FormTicketDisplay_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        m_QMAP.m_VginOrtho = False
        If m_QMAP.m_OrthoImage IsNot Nothing Then
            m_QMAP.m_OrthoImage.Dispose()
            m_QMAP.m_OrthoImage = Nothing
        End If
        If m_QMAP.m_OrthoStreets IsNot Nothing Then
            m_QMAP.m_OrthoStreets.Dispose()
            m_QMAP.m_OrthoStreets = Nothing
        End If
        If Not Map.Image Is Nothing Then
            btnRefreshMap.Visible = True
            Map.Image = Nothing
            Map.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Every flag is cleared first, so after the Select at most one mode is on. btnArea and
    ''' btnGridZoom have no Case, so for them all modes stay off with the NoMove2D cursor.
    ''' </summary>
    Private Sub ResetMapButtons(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParcelInfo.Click, btnGrids.Click, btnPlace.Click, btnBullseye.Click, btnNear.Click, btnMove.Click, btnPoint.Click, btnInterGet.Click, btnArea.Click, btnGridZoom.Click, btnDistance.Click
        m_QMAP.m_NearGet = False
        m_QMAP.m_InterGet = False
        m_QMAP.m_PlaceGet = False
        m_QMAP.m_BullseyeDraw = False
        m_QMAP.m_PolygonDraw = False
        m_QMAP.m_PolyLineDraw = False
        m_QMAP.m_PolyDraw = False
        m_QMAP.m_LineDraw = False
        m_QMAP.m_Drawing = False 'stop drawing polygons/lines.
        m_QMAP.m_GridsDisplayed = False
        m_QMAP.m_ParcelsDisplayed = False
        m_QMAP.m_DistanceOn = False
        m_QMAP.m_JumpToLatLongPointOn = False
        ' The grid selection is emptied for every sender except btnGrids, so pressing Grids again
        ' keeps the grids already picked.
        If Not sender Is btnGrids Then m_QMAP.m_Grids = New Collection
        Map.Cursor = Cursors.NoMove2D
        btnMove.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnGrids.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnBullseye.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnNear.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnInterGet.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnPlace.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnDistance.FlatStyle = Windows.Forms.FlatStyle.Standard
        btnPoint.FlatStyle = Windows.Forms.FlatStyle.Standard

        ' sender.name is resolved late-bound, which Option Strict Off allows.
        Select Case sender.name
            Case "btnMove"
                btnMove.FlatStyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = Cursors.NoMove2D
            Case "btnGrids"
                ' Grid mode is refused above 5000. For example, an altitude of "6000" falls back
                ' to move mode. CDbl throws if the panel text is not numeric.
                If CDbl(pnlAltitude.Text) <= 5000 Then
                    m_QMAP.m_GridsDisplayed = True
                    btnGrids.FlatStyle = Windows.Forms.FlatStyle.Flat
                    Map.Cursor = New Cursor(Me.GetType, "curGrid.cur")
                Else
                    btnMove.FlatStyle = Windows.Forms.FlatStyle.Flat
                    Map.Cursor = Cursors.NoMove2D
                    btnMove.Focus()
                End If
            Case "btnBullseye"
                m_QMAP.m_BullseyeDraw = True
                btnBullseye.FlatStyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = New Cursor(Me.GetType, "curBullsEye.cur")
                ' Starting a fresh collection discards earlier bullseyes, so the map shows only
                ' those drawn in this session of the tool.
                m_QMAP.m_Bullseye = New Collection
            Case "btnNear"
                m_QMAP.m_NearGet = True
                btnNear.FlatStyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = New Cursor(Me.GetType, "curNear.cur")
                ' The Near and Intersection modes likewise start with empty result collections,
                ' and Intersection also clears its list box.
                m_QMAP.m_Blocks = New Collection
            Case "btnInterGet"
                m_QMAP.m_InterGet = True
                btnInterGet.FlatStyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = New Cursor(Me.GetType, "curInterGet.cur")
                Intersections.Items.Clear()
                m_QMAP.m_Intersection_Points = New Collection
                m_QMAP.m_AllOfStreet = New Collection
                m_QMAP.m_AllOfCross = New Collection
            Case "btnPlace"
                m_QMAP.m_PlaceGet = True
                btnPlace.FlatStyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = New Cursor(Me.GetType, "curPlace.cur")
            Case "btnPolygon"
                m_QMAP.m_PolygonDraw = True
                sender.flatstyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = New Cursor(Me.GetType, "curPolyCircle.cur")
            Case "btnLine"
                m_QMAP.m_PolyLineDraw = True
                sender.flatstyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = New Cursor(Me.GetType, "curPolyLineLine.cur")
            Case "btnPDraw"
                m_QMAP.m_PolyDraw = True
                sender.flatstyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = New Cursor(Me.GetType, "curPDraw.cur")
            Case "btnLDraw"
                m_QMAP.m_LineDraw = True
                sender.flatstyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = New Cursor(Me.GetType, "curLDraw.cur")
            Case "btnDistance"
                m_QMAP.m_DistanceOn = True
                sender.flatstyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = New Cursor(Me.GetType, "curDistance.cur")
            Case "btnPoint"
                m_QMAP.m_JumpToLatLongPointOn = True
                sender.flatstyle = Windows.Forms.FlatStyle.Flat
                Map.Cursor = New Cursor(Me.GetType, "curPoint.cur")
            Case "btnParcelInfo"
                m_QMAP.m_ParcelsDisplayed = True
                Map.Cursor = New Cursor(Me.GetType, "curParcel.cur")
        End Select

        ' Repaints so the cursor and overlay changes show immediately.
        Map.Refresh()

    End Sub

    Private Sub btnFindStreet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindStreet.Click
        'does not change anything here - just a search for addresses
        If Street.Text.Trim.Length = 0 Then
            MsgBox("Must have a street!")
            Exit Sub
        End If
        ' The abbr call must come first, because both queries below read m_abbr.ful and
        ' m_abbr.nme, which it is given Street.Text to work on.
        m_QMAP.m_abbr.abbr(Street.Text)

        Dim reply As String
        Dim parts() As String
        Dim NumReturned As Integer
        Dim i As Integer
        ' The command is semicolon-separated, with the field list joined by colons. Single quotes
        ' are doubled inside the filter literal, so O'Neal is sent as O''Neal.
        reply = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & State.Text & ";" & County.Text & ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fullname='" + m_QMAP.m_abbr.ful.Replace("'", "''") + "';True", True)
        ' parts(0) holds the status and parts(1) onward hold one record each, so NumReturned
        ' counts the records. A reply of "OK;" gives NumReturned 1, but its empty parts(1) still
        ' counts as not found.
        parts = reply.Split(";")
        NumReturned = parts.Length - 1
        If NumReturned <= 0 OrElse parts(0) <> "OK" OrElse parts(1).Trim.Length <= 0 Then
            MsgBox(m_QMAP.m_abbr.Proper(Street.Text) & " not found, trying " & m_QMAP.m_abbr.nme)
            ' Second try matches the fename field against m_abbr.nme instead of the full name.
            reply = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & State.Text & ";" & County.Text & ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fename='" + m_QMAP.m_abbr.nme.Replace("'", "''") + "';True", True)
            parts = reply.Split(";")
            NumReturned = parts.Length - 1
            If NumReturned <= 0 OrElse parts(0) <> "OK" OrElse parts(1).Trim.Length <= 0 Then
                MsgBox(m_QMAP.m_abbr.nme & " not found, try using Search")
                Exit Sub
            End If
        End If

        Dim parts2() As String
        Dim StreetCode As String
        Dim AddressNumber As Long
        'MapRect object and streets array
        Dim StreetsMR As MapRect
        'flash object
        Dim StreetLn As MapLine
        Dim StreetsA As New ArrayList

        ' Copies only the records, skipping the status at index 0.
        For i = 1 To NumReturned
            StreetsA.Add(parts(i))
        Next
        ' Sorts the whole record strings, so the list is in text order of each record.
        StreetsA.Sort()
        Streets.Items.Clear()
        Streets.BeginUpdate()
        m_QMAP.m_StreetsList = New Collection
        Dim MLine As MapLine
        For i = 0 To StreetsA.Count - 1
            MLine = New MapLine(CStr(StreetsA(i)))
            ' The running "n) " prefix keeps Collection keys unique even when two records share a
            ' first field; a duplicate key would make Add throw.
            MLine.Name = CStr(i + 1) & ") " & StreetsA.Item(i).Split(",")(0)
            m_QMAP.m_StreetsList.Add(MLine, MLine.Name)
            'value: displayMember
            Streets.Items.Add(MLine.Name)
        Next
        Streets.EndUpdate()
        StreetCode = GetStringNumericPortion(Address.Text.Trim)
        ' Without a number in Address, the list is filled but no street is zoomed to or flashed.
        If StreetCode.Length = 0 Then Exit Sub
        For i = 0 To StreetsA.Count - 1
            ' Only the first comma-separated field is used. Its colon-separated values 2 and 3,
            ' and 4 and 5, are treated as two from/to address pairs.
            parts2 = StreetsA(i).Split(",")(0).Split(":")
            ' Long.Parse throws on a value too large for Long.
            AddressNumber = Long.Parse(StreetCode)
            ' Each pair is tested in both directions so descending ranges match too. For example,
            ' 120 with the pair 198,100 matches through the reversed test. And/Or do not
            ' short-circuit, so every CDbl runs and a non-numeric value throws.
            If (AddressNumber >= CDbl(parts2(2)) And AddressNumber <= CDbl(parts2(3))) Or _
             (AddressNumber >= CDbl(parts2(4)) And AddressNumber <= CDbl(parts2(5))) Or _
             (AddressNumber >= CDbl(parts2(3)) And AddressNumber <= CDbl(parts2(2))) Or _
             (AddressNumber >= CDbl(parts2(5)) And AddressNumber <= CDbl(parts2(4))) Then

                ' Only the first matching segment is used, because of the Exit For.
                StreetLn = New MapLine(CStr(StreetsA(i)))
                StreetsMR = StreetLn.Extent()
                ' Zooms to the centre of the segment's extent, passing Y before X.
                m_AppData.m_Lanletra.QuickMapZoom(State.Text, County.Text, StreetsMR.Center.Y, StreetsMR.Center.X, pnlAltitude.Text, Map, m_QMAP.m_MapCoords)
                m_QMAP.m_Highlighted = New Collection
                m_QMAP.m_Highlighted.Add(StreetLn)
                ' Both flash paths are reset so HighLight flashes only this street and no leftover
                ' points.
                m_QMAP.m_FlashLn.Reset()
                m_QMAP.m_FlashPt.Reset()
                ' The street's points are turned into pixel positions using m_MapCoords after
                ' QuickMapZoom has been given it.
                m_QMAP.m_FlashLn.AddLines(CType(StreetLn.ToMapPoints(), MapPoints).ToPixPointF(m_QMAP.m_MapCoords))
                ''flash the street
                Dim myThread As New System.Threading.Thread(AddressOf HighLight)
                myThread.Start()
                Streets.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every draw and refresh goes through Map.Invoke because controls may only be touched on the
    ''' UI thread. The street flashes 3 times at 250 ms on and 250 ms off, about 1.5 seconds in all;
    ''' the points flash 3 times at 100 ms, about 0.6 seconds.
    ''' </summary>
    Public Sub HighLight()
        ''flashing street
        If Not m_QMAP.m_FlashLn Is Nothing AndAlso m_QMAP.m_FlashLn.PointCount > 0 Then
            For i As Int32 = 1 To 3
                Map.Invoke(New Action(Of Drawing2D.GraphicsPath, Single)(AddressOf DrawFlash), m_QMAP.m_FlashLn, 4.0F)
                System.Threading.Thread.Sleep(250)
                ' The Refresh repaints over the red path, which is what turns each flash off.
                Map.Invoke(New MethodInvoker(AddressOf Map.Refresh))
                System.Threading.Thread.Sleep(250)
            Next
        End If

        ''flashing points
        If Not m_QMAP.m_FlashPt Is Nothing AndAlso m_QMAP.m_FlashPt.PointCount > 0 Then
            For i As Int32 = 1 To 3
                Map.Invoke(New Action(Of Drawing2D.GraphicsPath, Single)(AddressOf DrawFlash), m_QMAP.m_FlashPt, 3.0F)
                System.Threading.Thread.Sleep(100)
                Map.Invoke(New MethodInvoker(AddressOf Map.Refresh))
                System.Threading.Thread.Sleep(100)
            Next
        End If

    End Sub

    ' Draws a flash path on the map in red; HighLight's worker hands it to the UI thread.
    Private Sub DrawFlash(ByVal path As Drawing2D.GraphicsPath, ByVal width As Single)
        ' Draws on the control's surface rather than into Map.Image, so the next Refresh erases
        ' it. The pen and graphics are disposed because each is created anew per call.
        Dim drawingPen As New Pen(Color.Red, width)
        Dim diagramGraphic As Graphics = Map.CreateGraphics
        diagramGraphic.DrawPath(drawingPen, path)
        diagramGraphic.Dispose()
        drawingPen.Dispose()
    End Sub

    ''' <summary>
    ''' Modes are checked in a fixed order and each branch exits, so only the first active flag
    ''' acts. Clicks are ignored while a polygon or line is being drawn, or when no map image is
    ''' loaded.
    ''' </summary>
    Private Sub Map_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Map.Click
        Dim MClickP As Point
        Dim MIntP As Point
        Dim MLastP As Point
        'MapPoints object for distance calculation
        Dim MDistPs As MapPoints
        'Points object for distance calculation
        Dim PDistP As Point
        Dim MbllseyeP As MapPoint
        Dim MnewP As MapPoints
        'loop var for bulls eye ring (radius of ring)
        Dim k As Integer
        If m_QMAP.m_Drawing = True Then Exit Sub
        If Map.Image Is Nothing Then Exit Sub
        '****************DISTANCE MEASURE************************
        'if the user is using the distance measurement tool
        'then draw the the line.
        If m_QMAP.m_DistanceOn = True Then
            MClickP = New Point
            ' The position is read from the cursor, because plain EventArgs carries no
            ' coordinates.
            MClickP.X = Map.PointToClient(Cursor.Position).X
            MClickP.Y = Map.PointToClient(Cursor.Position).Y
            ' Pixel points pile up in m_Distances. From the second click on, the whole path is
            ' rebuilt from all of them with the current m_MapCoords.
            m_QMAP.m_Distances.Add(MClickP)
            'Start everything over if the user has 2 or more points.
            If m_QMAP.m_Distances.Count > 1 Then
                'create each Map point to insert into the line.
                MDistPs = New MapPoints
                For Each PDistP In m_QMAP.m_Distances
                    MDistPs.Add(New MapPoint(PDistP.X, PDistP.Y, m_QMAP.m_MapCoords, ""))
                Next
                'Draw Line
                m_QMAP.m_DistanceDraw.Parts = New MapParts(MDistPs)
            End If
            'erase last line as the user is drawing lines

            While m_QMAP.m_LastLine.Count > 0
                ' Points are popped in pairs, end first and then start, so m_LastLine must hold an
                ' even count or the second Pop fails.
                MLastP = m_QMAP.m_LastLine.Pop
                MIntP = m_QMAP.m_LastLine.Pop
                DrawXorLine(Map, MIntP, MLastP)
            End While
            Exit Sub
        End If

        If m_QMAP.m_BullseyeDraw = True Then
            ' draw a bullseye depending upon user preference
            MbllseyeP = New MapPoint(Map.PointToClient(Windows.Forms.Cursor.Position).X, Map.PointToClient(Cursor.Position).Y, m_QMAP.m_MapCoords)
            Dim MBullsEye As New MapPoly
            ' Ten rings, radius k/5280 for k = 100 to 1000; for example, k = 500 gives about
            ' 0.0947. Rings 500 and 1000 are red and 2 wide, the rest black and 1 wide, and each
            ' ring is named by its k.
            For k = 100 To 1000 Step 100
                MnewP = MbllseyeP.Buffer(k / 5280, True).ToMapPoints
                If k = 500 Or k = 1000 Then
                    MnewP.Pen = New System.Drawing.Pen(Color.Red, 2)
                Else : MnewP.Pen = New System.Drawing.Pen(Color.Black, 1)
                End If
                MnewP.Name = CStr(k)
                MBullsEye.Parts.Add(MnewP)
            Next
            ' Each click adds another bullseye to the collection.
            m_QMAP.m_Bullseye.Add(MBullsEye)
            Map.Refresh()
            Exit Sub
        End If

        '***************If get Nearest street *******************
        If m_QMAP.m_NearGet = True Then
            Dim MPointNear As New MapPoint(Map.PointToClient(Cursor.Position).X, Map.PointToClient(Cursor.Position).Y, m_QMAP.m_MapCoords)
            ' NearStreet receives a newly built point for the click position.
            Call NearStreet(New MapPoint(Map.PointToClient(Cursor.Position).X, Map.PointToClient(Cursor.Position).Y, m_QMAP.m_MapCoords))
            Exit Sub
        End If

        '***************If get Intersection*******************
        If m_QMAP.m_InterGet = True Then
            Dim MPointInter As New MapPoint(Map.PointToClient(Cursor.Position).X, Map.PointToClient(Cursor.Position).Y, m_QMAP.m_MapCoords)
            Call InterStreet(New MapPoint(Map.PointToClient(Cursor.Position).X, Map.PointToClient(Cursor.Position).Y, m_QMAP.m_MapCoords))
            Exit Sub
        End If

        '***********If get nearest place********************
        If m_QMAP.m_PlaceGet = True Then
            Dim MPointPlace As New MapPoint(Map.PointToClient(Cursor.Position).X, Map.PointToClient(Cursor.Position).Y, m_QMAP.m_MapCoords)
            ' GetPlace receives the click position as a map point.
            Call GetPlace(New MapPoint(Map.PointToClient(Cursor.Position).X, Map.PointToClient(Cursor.Position).Y, m_QMAP.m_MapCoords))
            Exit Sub
        End If

        'get point if the user clicks on Yahoo! Maps Options Box, Consumer Choice Button
        If m_QMAP.m_JumpToLatLongPointOn = True Then
            ' This mode lasts one click: it turns itself off and restores move mode afterwards.
            m_QMAP.m_JumpToLatLongPointOn = False
            Map.Cursor = Cursors.NoMove2D
            m_QMAP.m_JumpToLatLongPoint = New MapPoint(New MapPoint(Map.PointToClient(Cursor.Position).X, Map.PointToClient(Cursor.Position).Y, m_QMAP.m_MapCoords))
            ' Rounded to six decimals and shown with six digits; for example, X = -84.38801234
            ' becomes -84.388012. Y fills the latitude box and X the longitude box.
            m_QMAP.m_JumpToLatLongPoint.X = Math.Round(m_QMAP.m_JumpToLatLongPoint.X, 6)
            m_QMAP.m_JumpToLatLongPoint.Y = Math.Round(m_QMAP.m_JumpToLatLongPoint.Y, 6)
            JumpToLat.Text = Format(m_QMAP.m_JumpToLatLongPoint.Y, "###.000000")
            JumpToLong.Text = Format(m_QMAP.m_JumpToLatLongPoint.X, "####.000000")
            btnPoint.FlatStyle = Windows.Forms.FlatStyle.Standard
            btnMove.FlatStyle = Windows.Forms.FlatStyle.Flat
            btnMove.Focus()
            Map.Refresh()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking ends the distance tool: it clears the stack of previous lines and the info
    ''' text, then returns to move mode.
    ''' </summary>
    Private Sub Map_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Map.DoubleClick

        '*****Clear Everything from last time for distance tool*****
        If Map.Image Is Nothing Then Exit Sub
        'if the user is using the distance measurement tool
        'then draw the the line.
        If m_QMAP.m_DistanceOn = True Then
            m_QMAP.m_LastLine.Clear()
            pnlInfo.Text = ""
            Map.Refresh()
            Map.Cursor = Cursors.NoMove2D
            m_QMAP.m_DistanceOn = False
            btnDistance.FlatStyle = Windows.Forms.FlatStyle.Standard
            btnMove.FlatStyle = Windows.Forms.FlatStyle.Flat
            btnMove.Focus()
            Map.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' A zoom drag starts only when no tool mode is on. It records the start point and a fresh
    ''' m_ZoomLast stack. A MouseDown while m_Zooming is already true does nothing.
    ''' </summary>
    Private Sub Map_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Map.MouseDown
        'If here, then this is an on/off function.
        '****************ZOOMING DOWN *****************************
        'if the user clicks down and holds, then one is quickly
        'zooming in.
        If Map.Image Is Nothing Then Exit Sub
        If m_QMAP.m_PolygonDraw = True Or _
            m_QMAP.m_PolyLineDraw = True Or _
            m_QMAP.m_GridsDisplayed = True Or _
            m_QMAP.m_ParcelsDisplayed = True Or _
            m_QMAP.m_DistanceOn = True Or _
            m_QMAP.m_BullseyeDraw = True Or _
            m_QMAP.m_NearGet = True Or _
            m_QMAP.m_InterGet = True Or _
            m_QMAP.m_PlaceGet = True Or _
            m_QMAP.m_JumpToLatLongPointOn = True Then
            Exit Sub
        End If

        If m_QMAP.m_Zooming = False Then
            m_QMAP.m_Zooming = True

            m_QMAP.m_ZoomStart = New Point(Map.PointToClient(Cursor.Position).X, Map.PointToClient(Cursor.Position).Y)
            m_QMAP.m_ZoomLast = New Stack
            Exit Sub
        End If
    End Sub
End Class
