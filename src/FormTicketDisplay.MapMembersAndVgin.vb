' Finds the members whose notification grids or shapes touch the current map view, lists them,
' draws a selected member's areas on the map, and overlays an ortho image from a map web service.
' The Get Members handler fills the shared MemberNotifications sorted list from two sources: grid
' polygons named by a getshapes command, and member shapes built from vertex rows. It then drops
' members whose geometry misses the view and rebuilds lvMembers. The selection handler reads that
' same list, so Get Members must run before anything can be drawn. The ortho handler stores the
' fetched bitmap and its scaling in m_QMAP and refreshes Map, and the reset handler restores the
' image adjustment trackbars.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows.Forms
Imports TicketSearch.PolyMap
Imports System.Net.Mail

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each entry in MemberNotifications is keyed by member code and keeps two lists: grids, from
    ''' always-notify polygon membership, and polygons, from the member's own shapes. Entries that
    ''' have no geometry intersecting the view rectangle are removed. Rows are shaded pink when a
    ''' member touches the user's selected area or selected grids.
    ''' </summary>
    Private Sub btnGetMembers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetMembers.Click

        ' Exits before anything is cleared, so an altitude above 5000 leaves the previous list and
        ' map as they were.
        If CDbl(pnlAltitude.Text) > 5000 Then
            MsgBox("Must be at zoom level 5 or lower!")
            Exit Sub
        End If

        lvMembers.Clear()
        MemberNotifications.Clear()

        With m_AppData.m_Lanletra
            ' The view bounds are sent in the order top, bottom, left, right. The reply is split
            ' on semicolons: field 0 is the status, and each later field is one shape whose name
            ' comes before its first comma.
            Dim ShapesResponse As String = .GetCommand("QMBulk;getshapes;" & Me.State.Text & ";" & Me.County.Text & ";Grids;name;;" & m_QMAP.m_MapCoords.Top & ";" & m_QMAP.m_MapCoords.Bottom & ";" & m_QMAP.m_MapCoords.Left & ";" & m_QMAP.m_MapCoords.Right & ";False", True)
            Dim Response() As String = ShapesResponse.Split(";"c)
            ' The grid step needs an OK status and a non-blank first shape; if either is missing,
            ' only the shapes query below contributes members.
            If Response.Length > 1 AndAlso Response(0) = "OK" AndAlso Response(1).Trim.Length > 0 Then

                Dim oGridsInView As New Collections.SortedList

                For I As Integer = 1 To Response.Length - 1

                    Dim oMapPoly As New MapPoly(Response(I))

                    ' SortedList.Add throws on a duplicate name; the exception is swallowed, so
                    ' the first grid parsed under a name is the one kept.
                    Try
                        oGridsInView.Add(oMapPoly.Name, oMapPoly)
                    Catch ex As Exception

                    End Try
                Next

                ' Builds the quoted SQL IN list with quotes doubled. Names A and O'B give
                ' ",'A','O''B'", and Substring(1) drops the leading comma. The loop always runs at
                ' least once here because Response.Length > 1.
                Dim szNames As String = ""
                For I As Integer = 1 To Response.Length - 1
                    szNames &= ",'" & Replace(Response(I).Split(","c)(0), "'", "''") & "'"
                Next
                szNames = szNames.Substring(1)

                ' Selects members of the named polygons in this state and county that are flagged
                ' always_notify, active, and inside their birth/death window. The current time is
                ' sent as formatted text for the database to compare.
                Dim sql As String = "select polygon=p.name,pm.gridlet,m.code,m.name " & _
                                    "from polygons p, polygon_members pm, members m " & _
                                    "where p.st='" & Replace(m_QMAP.m_st, "'", "''") & "' and p.co='" & Replace(m_QMAP.m_co, "'", "''") & "' and p.name in(" & szNames & ")" & _
                                    " and always_notify=1" & _
                                    " and '" & Format(Now(), "MM/dd/yy hh:mm tt") & "'>=birth and '" & Format(Now(), "MM/dd/yy hh:mm tt") & "'<death" & _
                                    " and p.polygon=pm.polygon and pm.member_id=m.member_id and m.active=1"
                ' When the user has a member list and member-access viewing is on, results are
                ' limited to those member ids; the shapes query repeats the same filter.
                If m_AppData.m_szUserMembers.Length > 0 And m_AppData.MemberMapDataViewByMemberAccess Then
                    sql &= " AND m.member_id IN (" & m_AppData.m_szUserMembers & ")"
                End If
                Dim dsGrids As DataSet = m_AppData.m_Lanletra.GetSqlDs(sql, True)
                For Each dr As DataRow In dsGrids.Tables(0).Rows
                    ' The first row for a code creates its entry. Later rows for the same code
                    ' append the grid looked up by polygon name among the shapes parsed above.
                    Dim index As Integer = MemberNotifications.IndexOfKey(dr("code"))

                    If index = -1 Then
                        Dim oNotification As New MemberNotification
                        With oNotification
                            .code = dr("code")
                            .name = dr("name")

                            Dim oGrids As New ArrayList
                            oGrids.Add(oGridsInView(dr("polygon")))

                            .grids = oGrids
                            .polygons = New ArrayList
                        End With
                        MemberNotifications.Add(oNotification.code, oNotification)
                    Else
                        Dim oNotification As MemberNotification
                        oNotification = MemberNotifications.Item(dr("code"))
                        oNotification.grids.Add(oGridsInView(dr("polygon")))
                    End If
                Next

            End If

            ' Returns one row per vertex record, each with up to nine lat/long pairs, for shapes
            ' whose bounding box overlaps the view. Commas in shape names become slashes so the
            ' name stays one field when it is prefixed to the comma-separated coordinates given to
            ' MapPoly.
            Dim sqlShapes As String = "select name=replace(s.name,',','/'),v.*,m.code,member_name=m.name " & _
                                "from shapes s with (nolock), shape_vertices v (nolock,index=polygon_id), members m " & _
                                "where (long_min<=" & m_QMAP.m_MapCoords.Right & " and long_max>=" & m_QMAP.m_MapCoords.Left & " and lat_max>=" & m_QMAP.m_MapCoords.Bottom & " and lat_min<=" & m_QMAP.m_MapCoords.Top & ")" & _
                                " and '" & Format(Now(), "MM/dd/yy hh:mm tt") & "'>=birth and '" & Format(Now(), "MM/dd/yy hh:mm tt") & "'<death" & _
                                " and s.polygon_id=v.polygon_id and s.member_id=m.member_id and m.active=1 "
            If m_AppData.m_szUserMembers.Length > 0 And m_AppData.MemberMapDataViewByMemberAccess Then
                sqlShapes &= " AND m.member_id IN (" & m_AppData.m_szUserMembers & ") "
            End If
            ' Ordering by polygon_id and then sequence keeps each shape's rows together and in
            ' order. The loop below depends on this to find a shape's end by a change of id.
            sqlShapes &= " order by s.polygon_id,v.sequence"

            Dim ds As DataSet = m_AppData.m_Lanletra.GetSqlDs(sqlShapes, True)

            ' Running state for the shape being assembled: its id, name, owning member, and its
            ' coordinate text.
            Dim szCurrentPolyId As String = ""
            Dim szCurrentGrid As String = ""

            Dim szCurrentCODE As String = ""
            Dim szCurrentNAME As String = ""

            Dim szCurrentPoly As String = ""

            For I As Integer = 0 To ds.Tables(0).Rows.Count - 1
                Dim dr As DataRow = ds.Tables(0).Rows(I)

                ' Seeds the state from the first row so that row is not mistaken for a shape
                ' boundary.
                If szCurrentPolyId.Length = 0 Then
                    szCurrentPolyId = dr("polygon_id")
                    szCurrentGrid = dr("name")
                    szCurrentCODE = dr("code")
                    szCurrentNAME = dr("member_name")
                End If

                ' A new id means the text gathered so far belongs to the previous shape, so it is
                ' flushed to that shape's member. The state is then reset from this row, whose
                ' coordinates are appended below.
                If szCurrentPolyId <> dr("polygon_id") Or I > ds.Tables(0).Rows.Count - 1 Then
                    Dim index As Integer = MemberNotifications.IndexOfKey(szCurrentCODE)

                    If index = -1 Then
                        Dim oNotification As New MemberNotification
                        With oNotification
                            .code = szCurrentCODE
                            .name = szCurrentNAME
                            Dim oPolys As New ArrayList
                            ' The MapPoly text is the name followed by ",long,lat" pairs, for
                            ' example "Zone/A,-77.1,38.2,-77.0,38.2".
                            oPolys.Add(New MapPoly(szCurrentGrid & szCurrentPoly))

                            .polygons = oPolys
                            .grids = New ArrayList
                        End With
                        MemberNotifications.Add(oNotification.code, oNotification)
                    Else
                        Dim oNotification As MemberNotification
                        oNotification = MemberNotifications.Item(szCurrentCODE)
                        oNotification.polygons.Add(New MapPoly(szCurrentGrid & szCurrentPoly))
                    End If


                    szCurrentPolyId = dr("polygon_id")
                    szCurrentGrid = dr("name")
                    szCurrentCODE = dr("code")
                    szCurrentNAME = dr("member_name")

                    szCurrentPoly = ""
                End If

                ' Appends at most nine pairs per row and stops at the first zero lat or long. If
                ' lat1 to lat3 are set and lat4 is 0, three pairs are added.
                For N As Integer = 1 To 9
                    If dr("lat" & N) = 0 Or dr.Item("long" & N) = 0 Then Exit For
                    szCurrentPoly &= "," & dr("long" & N) & "," & dr("lat" & N)
                Next N


            Next

            ' Flushes the last shape, which no change of id follows. An empty result leaves
            ' szCurrentPoly empty, so nothing is added.
            If szCurrentPoly.Length > 0 Then
                Dim index As Integer = MemberNotifications.IndexOfKey(szCurrentCODE)

                If index = -1 Then
                    Dim oNotification As New MemberNotification
                    With oNotification
                        .code = szCurrentCODE
                        .name = szCurrentNAME
                        Dim oPolys As New ArrayList
                        oPolys.Add(New MapPoly(szCurrentGrid & szCurrentPoly))

                        .polygons = oPolys
                        .grids = New ArrayList
                    End With
                    MemberNotifications.Add(oNotification.code, oNotification)
                Else
                    Dim oNotification As MemberNotification
                    oNotification = MemberNotifications.Item(szCurrentCODE)
                    oNotification.polygons.Add(New MapPoly(szCurrentGrid & szCurrentPoly))
                End If
            End If


            ' The view rectangle as a polygon, used to test each member's geometry.
            Dim MapPoly As New PolyMap.MapPoly(m_QMAP.m_MapCoords.ToPolygon)
            ' Walks backward so RemoveAt(I) never shifts an entry that is still to be visited.
            For I As Integer = MemberNotifications.Values.Count - 1 To 0 Step -1
                Dim oNotification As MemberNotification = MemberNotifications.GetByIndex(I)

                Dim bInclude As Boolean = False
                For Each oPoly As PolyMap.MapPoly In oNotification.polygons
                    If oPoly.Intersects(MapPoly) Then
                        bInclude = True
                        Exit For
                    End If
                Next

                ' Grids are tested only when none of the member's shapes intersected the view.
                If Not bInclude Then
                    For Each oPoly As PolyMap.MapPoly In oNotification.grids
                        If oPoly.Intersects(MapPoly) Then
                            bInclude = True
                            Exit For
                        End If
                    Next
                End If

                If Not bInclude Then
                    MemberNotifications.RemoveAt(I)
                End If


            Next
        End With

        ' Columns are rebuilt on every call, so repeated clicks do not stack duplicate headers.
        lvMembers.Clear()
        lvMembers.Columns.Clear()

        lvMembers.Columns.Add("Code", 100, HorizontalAlignment.Left)
        lvMembers.Columns.Add("Name", 500, HorizontalAlignment.Left)
        lvMembers.View = View.Details

        lvMembers.CheckBoxes = False
        lvMembers.MultiSelect = False
        lvMembers.FullRowSelect = True
        lvMembers.GridLines = True

        For Each oMember As MemberNotification In MemberNotifications.Values
            Dim li As New ListViewItem(oMember.code)
            li.SubItems.Add(oMember.name)

            ' Highlighting applies only while the user has a selected area or selected grids; only
            ' the element at m_AreaSelected(1) is tested.
            If m_QMAP.m_AreaSelected.Count > 0 Or m_QMAP.m_GridsSelected.Count > 0 Then
                ' look for grids touching user selected polygons for highlighted members
                For Each oPoly As MapPoly In oMember.grids
                    ' A grid is a match when it intersects the selected area or has the same name
                    ' as a selected grid.
                    If m_QMAP.m_AreaSelected.Count > 0 AndAlso oPoly.Intersects(m_QMAP.m_AreaSelected(1)) Then
                        li.BackColor = Color.LightPink
                        ' GoTo jumps out of all the nested loops at the first match, so each row
                        ' is coloured once and then added.
                        GoTo InCurrentGrids
                    End If

                    ' look for grids touching if target is special grids
                    For Each oGrid As MapPoly In m_QMAP.m_GridsSelected
                        If oGrid.Name = oPoly.Name Then
                            li.BackColor = Color.LightPink
                            GoTo InCurrentGrids
                        End If
                    Next
                Next

                ' Next tests the member's own shapes against the selected area.
                If m_QMAP.m_AreaSelected.Count > 0 Then
                    For Each oPoly As MapPoly In oMember.polygons
                        If oPoly.Intersects(m_QMAP.m_AreaSelected(1)) Then
                            li.BackColor = Color.LightPink
                            GoTo InCurrentGrids
                        End If
                    Next
                End If

                ' look for grids with special area geographies inside grids
                If m_QMAP.m_AreaSelected.Count = 0 And oMember.polygons.Count > 0 And m_QMAP.m_GridsSelected.Count > 0 Then
                    ' With no area selected, a member's shapes count as a match when they
                    ' intersect any selected grid.
                    For Each oNotificationPoly As MapPoly In oMember.polygons
                        For Each oGridPoly As MapPoly In m_QMAP.m_GridsSelected
                            If oNotificationPoly.Intersects(oGridPoly) Then
                                li.BackColor = Color.LightPink
                                GoTo InCurrentGrids
                            End If
                        Next
                    Next
                End If
            End If
' Every row reaches this label, whether or not it was highlighted.
InCurrentGrids:
            lvMembers.Items.Add(li)
        Next

        Map.Refresh()
    End Sub

    ''' <summary>
    ''' Draws straight onto Map through CreateGraphics, so the highlight is not kept and is erased
    ''' by the next repaint. A selected member's grids are filled with a 25% hatch; its shapes are
    ''' filled as XOR regions and then outlined.
    ''' </summary>
    Private Sub lvMembers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvMembers.SelectedIndexChanged

        Dim g As Graphics = Map.CreateGraphics

        ' Refresh repaints Map at once, which clears the previous member's highlight before
        ' drawing the new one.
        Map.Refresh()

        For Each lvItem As ListViewItem In lvMembers.SelectedItems
            For Each oMember As MemberNotification In MemberNotifications.Values
                ' The list item's text is the code column, so members are matched by code with a
                ' linear scan.
                If oMember.code = lvItem.Text Then

                    Dim pen As New Pen(Color.Indigo, 2)
                    Dim hatchBrush As New HatchBrush(HatchStyle.Percent25, Color.Indigo, Color.Transparent)

                    Dim oPoly As MapPoly
                    For Each oPoly In oMember.grids
                        For Each oPart As MapPoints In oPoly.Parts.Part
                            Dim oPoints As PointF() = oPart.ToPixPointF(m_QMAP.m_MapCoords)
                            g.DrawPolygon(pen, oPoints)
                            g.FillPolygon(hatchBrush, oPoints)
                        Next
                    Next


                    ' The parts of one shape are combined with Xor, so overlapping parts, such as
                    ' a ring drawn inside another, cancel out and are left unfilled.
                    Dim Region As Region
                    For Each oPoly In oMember.polygons
                        For N As Integer = 0 To oPoly.Parts.Count - 1
                            Dim parts As PointF() = oPoly.Parts.Part(N).ToPixPointF(m_QMAP.m_MapCoords)

                            ' A part with fewer than three points has no area and is left out of
                            ' the fill, but it is still outlined below.
                            If parts.Length > 2 Then
                                Dim objPath As New GraphicsPath
                                objPath.AddPolygon(parts)
                                If Region Is Nothing Then
                                    Region = New Region(objPath)
                                Else
                                    Region.Xor(objPath)
                                End If
                                objPath.Dispose()
                            End If
                        Next
                        If Region IsNot Nothing Then
                            g.FillRegion(hatchBrush, Region)
                            ' Emptying the region after each shape means the next shape's first
                            ' Xor starts from nothing, so earlier shapes do not affect its fill.
                            Region.MakeEmpty()
                        End If
                    Next

                    ' Outlines are drawn after all fills so the edges sit on top of the hatching.
                    For Each oPoly In oMember.polygons
                        For N As Integer = 0 To oPoly.Parts.Count - 1
                            g.DrawPolygon(pen, oPoly.Parts.Part(N).ToPixPointF(m_QMAP.m_MapCoords))
                        Next
                    Next

                    pen.Dispose()
                    hatchBrush.Dispose()
                    If Region IsNot Nothing Then
                        Region.Dispose()
                        Region = Nothing
                    End If

                End If
            Next
        Next lvItem

        g.Dispose()

    End Sub

    ''' <summary>
    ''' Restores the default transparency and colour trackbar values, then refreshes Map so they
    ''' take effect.
    ''' </summary>
    Private Sub btnImageColorReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImageColorReset.Click
        tbImageTransparency.Value = 5
        tbImageRed.Value = 10
        tbImageGreen.Value = 10
        tbImageBlue.Value = 10
        tbImageGamma.Value = 10
        Map.Refresh()
    End Sub


    ''' <summary>
    ''' Requests a JPEG of the current view at Map's pixel size from the ortho service, then stores
    ''' it with its degree-per-pixel scaling in m_QMAP.
    ''' </summary>
    Private Sub btnImageShowVGIN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImageShowVGIN.Click

        If CInt(pnlAltitude.Text) > 5000 Then
            MsgBox("Must be at map zoom level 5 or lower to display orthos", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        Try

            Dim oService As New gov.virginia.gismaps.VBMP2006_2007_MapServer
            oService.Url = m_AppData.m_szVginUrl
            oService.Credentials = New System.Net.NetworkCredential("YOUR_USER_NAME", "YOUR_PASSWORD")

            Dim info As gov.virginia.gismaps.MapServerInfo
            ' The server's default map description and spatial reference are reused, with only the
            ' extent replaced.
            info = oService.GetServerInfo("Layers")

            Dim mapDesc As gov.virginia.gismaps.MapDescription
            mapDesc = info.DefaultMapDescription

            Dim mapRect As New MapRect(m_QMAP.m_MapCoords.Top, m_QMAP.m_MapCoords.Bottom, m_QMAP.m_MapCoords.Left, m_QMAP.m_MapCoords.Right, "")

            Dim xMin, yMin, xMax, yMax As Double
            Dim env As gov.virginia.gismaps.EnvelopeN
            env = CType(mapDesc.MapArea.Extent, gov.virginia.gismaps.EnvelopeN)
            env.SpatialReference = info.SpatialReference

            ' VA_SPC is given a corner's Y and X and fills the two variables after them. The
            ' top-left corner gives XMin and YMax, and the bottom-right gives XMax and YMin; xMin
            ' is reused as scratch for the second call.
            VA_SPC(mapRect.TopLeft.Y, mapRect.TopLeft.X, xMin, yMax)
            env.XMin = xMin
            env.YMax = yMax

            VA_SPC(mapRect.BottomRight.Y, mapRect.BottomRight.X, xMin, yMin)
            env.XMax = xMin
            env.YMin = yMin

            Dim extent As New gov.virginia.gismaps.MapExtent
            extent.Extent = env
            mapDesc.MapArea = extent

            Dim imageType As New gov.virginia.gismaps.ImageType
            imageType.ImageFormat = gov.virginia.gismaps.esriImageFormat.esriImageJPG
            ' Mime data makes the service return the image bytes in result.ImageData, which are
            ' read into a stream below.
            imageType.ImageReturnType = gov.virginia.gismaps.esriImageReturnType.esriImageReturnMimeData

            Dim imageDisplay As New gov.virginia.gismaps.ImageDisplay
            ' The image matches Map's pixel size, so one image pixel covers one screen pixel.
            imageDisplay.ImageHeight = Map.Height + 0
            imageDisplay.ImageWidth = Map.Width + 0
            imageDisplay.ImageDPI = 96

            Dim imageDesc As New gov.virginia.gismaps.ImageDescription
            imageDesc.ImageDisplay = imageDisplay
            imageDesc.ImageType = imageType

            Dim result As gov.virginia.gismaps.MapImage
            result = oService.ExportMapImage(mapDesc, imageDesc)

            Dim stream As New MemoryStream(result.ImageData)
            ' The old image is disposed only after the new one is assigned. If FromStream throws,
            ' m_QMAP keeps its previous image.
            Dim oldOrthoImage As IDisposable = m_QMAP.m_OrthoImage
            m_QMAP.m_OrthoImage = System.Drawing.Bitmap.FromStream(stream)
            If oldOrthoImage IsNot Nothing Then oldOrthoImage.Dispose()
            m_QMAP.m_VginOrtho = True
            m_QMAP.m_OrthoCoords.Top = mapRect.Top
            m_QMAP.m_OrthoCoords.Bottom = mapRect.Bottom
            m_QMAP.m_OrthoCoords.Left = mapRect.Left
            m_QMAP.m_OrthoCoords.Right = mapRect.Right
            ' Degrees per image pixel. A view 0.02 degrees wide shown at 800 pixels gives
            ' 0.000025.
            m_QMAP.m_OrthoCoords.XtoLon = mapRect.Width / imageDisplay.ImageWidth
            m_QMAP.m_OrthoCoords.YtoLat = mapRect.Height / imageDisplay.ImageHeight
            m_QMAP.m_OrthoZoom = CInt(pnlAltitude.Text)


            ' A transparency of 0 is raised to 5, shown as "0.5", which is the same value the
            ' reset button uses.
            If tbImageTransparency.Value = 0 Then
                tbImageTransparency.Value = 5
                txtImageTransparency.Text = "0.5"
            End If


            ' The street overlay is fetched when the box is checked; otherwise any existing
            ' overlay is disposed and cleared.
            If cbOrthoStreets.Checked Then
                GetOrthoStreets()
            Else
                If Not m_QMAP.m_OrthoStreets Is Nothing Then
                    m_QMAP.m_OrthoStreets.Dispose()
                    m_QMAP.m_OrthoStreets = Nothing
                End If
            End If


            Map.Refresh()

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "An error has occurred while retrieving VGIN ortho")
        End Try
        Me.Cursor = Cursors.Default

    End Sub

End Class
