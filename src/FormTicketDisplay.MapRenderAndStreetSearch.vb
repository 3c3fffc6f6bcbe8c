Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing.Imaging

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region

    'Renders the Map with given Graphics G
    Private Sub RENDER_MAP(ByRef G As Graphics)
        ' The current cursor is saved so it can be put back at the end of the render, and a wait
        ' cursor is shown while the layers are drawn.
        Dim oldCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        ' If any edge or the size of the current map extent is zero, nothing is drawn, because
        ' every layer below converts its coordinates through this extent.
        If m_QMAP.m_MapCoords.Left = 0 Or m_QMAP.m_MapCoords.Top = 0 Or m_QMAP.m_MapCoords.Height = 0 Or m_QMAP.m_MapCoords.Width = 0 Then
            Exit Sub
        End If

        If Not m_QMAP.m_OrthoImage Is Nothing Then
            'If we are currently displaying a different zoom than the Ortho, dump it
            If CDbl(pnlAltitude.Text) <> m_QMAP.m_OrthoZoom Then
                ' The cached ortho image only matches the altitude it was fetched at. When the
                ' altitude panel shows another value, the image and its street overlay are
                ' disposed and cleared, and the flag is reset, so no ortho is drawn on this pass.
                If Not m_QMAP.m_OrthoImage Is Nothing Then m_QMAP.m_OrthoImage.Dispose()
                m_QMAP.m_OrthoImage = Nothing
                If Not m_QMAP.m_OrthoStreets Is Nothing Then m_QMAP.m_OrthoStreets.Dispose()
                m_QMAP.m_OrthoStreets = Nothing
                m_QMAP.m_VginOrtho = False
            Else

                Dim matrix As New ColorMatrix
                Dim imgAttr As New ImageAttributes

                ' Each track bar is scaled by a tenth into the colour matrix diagonal. For
                ' example, a value of 10 gives 1.0 and leaves that channel unchanged, and 5 halves
                ' it. Matrix33 scales alpha, so it controls how see-through the ortho is.
                matrix.Matrix00 = CType((tbImageRed.Value / 10), Single)
                matrix.Matrix11 = CType((tbImageGreen.Value / 10), Single)
                matrix.Matrix22 = CType((tbImageBlue.Value / 10), Single)
                matrix.Matrix33 = CType((tbImageTransparency.Value / 10), Single)
                matrix.Matrix44 = 1
                imgAttr.SetColorMatrix(matrix)
                ' Gamma uses the same tenth scale, so a bar value of 10 gives a gamma of 1.0.
                imgAttr.SetGamma((tbImageGamma.Value / 10))

                Dim ptTemp As PolyMap.MapPoint

                ptTemp = New PolyMap.MapPoint(m_QMAP.m_OrthoCoords.Left, m_QMAP.m_OrthoCoords.Top, "")
                ' The ortho's top-left corner in map coordinates is converted to a pixel position
                ' in the current view. The image is drawn from that point at its own pixel size.
                Dim ptOrtho As PointF = ptTemp.ToPixPointF(m_QMAP.m_MapCoords)

                Dim Adjustments As COrthoAdjustmentEntry

                ' The adjustment entry is looked up by the state code joined to the county code.
                ' The angle, zooms and offsets of that entry decide which stretch is applied.
                Adjustments = m_AppData.m_Ortho_Adjustments.GetOrthoAdjustment(m_QMAP.m_st & m_QMAP.m_co)

                Dim ImgStretch As Image = Nothing
                Dim Wide As Double = 1
                Dim High As Double = 1
                Dim Rot As Double = 0
                ' The built-in stretch is used only when the ortho flag is set and the stored
                ' adjustment is all identity values: angle 0, zooms 1 and offsets 0. In every
                ' other case the stored values are passed along with the map control's size
                ' instead of the image size.
                If m_QMAP.m_VginOrtho And Adjustments.m_nAngle = 0 And Adjustments.m_nXZoom = 1 And Adjustments.m_nYZoom = 1 And Adjustments.m_nXOffset = 0 And Adjustments.m_nYOffset = 0 Then
                    ' The rotation grows with distance east of -79.5 and with the sine of the
                    ' latitude. For example, CenterX -78.5 and CenterY 30 give 1 × 0.5 = 0.5. The
                    ' listed state and county keys then override the rotation and the stretch with
                    ' fixed values.
                    Rot = (m_QMAP.m_OrthoCoords.CenterX - -79.5) * Sin(m_QMAP.m_OrthoCoords.CenterY * PI / 180)
                    Wide = 1.03
                    High = 1.05
                    Select Case m_QMAP.m_st & m_QMAP.m_co
                        Case "51003", "51530"
                            Rot = 0.4
                            Wide = 1.04
                            High = 1.0
                        Case "51111", "51147"
                            Rot = 1.2
                            Wide = 1.04
                            High = 0.98
                    End Select
                    ' The chosen rotation, width and height factors are written to the console
                    ' output.
                    Console.WriteLine(Rot & ", " & Wide & ", " & High)
                    ImgStretch = HelperFunc.RotateImage(m_QMAP.m_OrthoImage, Rot, Wide, High, 0, 0, m_QMAP.m_OrthoImage.Width, m_QMAP.m_OrthoImage.Height)
                Else
                    ImgStretch = HelperFunc.RotateImage(m_QMAP.m_OrthoImage, Adjustments.m_nAngle, Adjustments.m_nXZoom, Adjustments.m_nYZoom, Adjustments.m_nXOffset, Adjustments.m_nYOffset, Map.Width, Map.Height)
                End If

                ' The single-precision pixel origin is narrowed into the integer rectangle. The
                ' rectangle's size is the stretched image's own size, so the image is placed
                ' without further scaling.
                Dim r As New Rectangle(ptOrtho.X, ptOrtho.Y, ImgStretch.Width, ImgStretch.Height)

                G.DrawImage(ImgStretch, r, 0, 0, ImgStretch.Width, ImgStretch.Height, GraphicsUnit.Pixel, imgAttr)

                If cbOrthoStreets.Checked And Not m_QMAP.m_OrthoStreets Is Nothing Then
                    ' The street overlay shares the ortho's origin and colour attributes, so it
                    ' lines up with the stretched ortho and fades with it.
                    G.DrawImage(m_QMAP.m_OrthoStreets, New Rectangle(ptOrtho.X, ptOrtho.Y, m_QMAP.m_OrthoStreets.Width, m_QMAP.m_OrthoStreets.Height), 0, 0, m_QMAP.m_OrthoStreets.Width, m_QMAP.m_OrthoStreets.Height, GraphicsUnit.Pixel, imgAttr)
                End If

                ' The stretched copy is rebuilt on every render and released here. The source
                ' ortho stays cached for later passes.
                ImgStretch.Dispose()
                ImgStretch = Nothing
                imgAttr.Dispose()
            End If
        End If

        'Draw Questioned parcel first so No Data is not highlighted
        If Not m_QMAP.m_ParcelHighlight.Name Is Nothing Then
            ' A multi-part parcel gets each ring filled cyan and outlined.
            For Each MapPoints As PolyMap.MapPoints In m_QMAP.m_ParcelHighlight.Parts.Part

                Using hlBrush As New SolidBrush(Color.Cyan), hlPen As New Pen(Color.DarkGray)
                    G.FillPolygon(hlBrush, MapPoints.ToPixPointF(m_QMAP.m_MapCoords))
                    G.DrawPolygon(hlPen, MapPoints.ToPixPointF(m_QMAP.m_MapCoords))
                End Using
            Next
        End If

        'Draw Parcel Information
        For Each PolyMapInfo As PolyMap.MapPoly In m_QMAP.m_Parcels

            ' Every ring of every parcel is hatched and outlined with a thick violet pen.
            For Each MapPoints As PolyMap.MapPoints In PolyMapInfo.Parts.Part

                Using parcelBrush As New System.Drawing.Drawing2D.HatchBrush(Drawing2D.HatchStyle.ForwardDiagonal, Color.BlueViolet, Color.Transparent), parcelPen As New Pen(Color.DarkViolet, 3)
                    G.FillPolygon(parcelBrush, MapPoints.ToPixPointF(m_QMAP.m_MapCoords))
                    G.DrawPolygon(parcelPen, MapPoints.ToPixPointF(m_QMAP.m_MapCoords))
                End Using

                ' Parcel labels appear only at altitudes of 500 or less, and only the first
                ' space-separated word of the name is shown. For example, "120 OAK RD" is labelled
                ' "120". A name that starts with a space yields an empty word, so the full name is
                ' used instead.
                If CDbl(pnlAltitude.Text) <= 500 Then
                    Dim parts As String() = PolyMapInfo.Name.Split(" ")
                    Dim p As String = ""
                    If parts.Length > 0 Then
                        p = parts(0)
                    End If
                    Map_DrawTextGD(PolyMapInfo, G, p)
                End If
            Next
        Next

        'Mark a Jump To Lat Long Point
        If Not m_QMAP.m_JumpToLatLongPoint Is Nothing Then
            If Not m_QMAP.m_JumpToLatLongPoint.Name Is Nothing Then
                ' The jump point is marked with a red cross 20 pixels wide and 20 pixels high.
                Dim p As PointF = m_QMAP.m_JumpToLatLongPoint.ToPixPointF(m_QMAP.m_MapCoords)

                Using markPen As New Pen(Color.Red, 3)
                    G.DrawLine(markPen, p.X, p.Y - 10, p.X, p.Y + 10)
                    G.DrawLine(markPen, p.X - 10, p.Y, p.X + 10, p.Y)
                End Using
            End If
        End If
        'Draw a Marker on Place Layer
        If Not m_QMAP.m_PlacePt Is Nothing Then
            If Not m_QMAP.m_PlacePt.Name Is Nothing Then
                Dim ptPlace As PointF = m_QMAP.m_PlacePt.ToPixPointF(m_QMAP.m_MapCoords)
                G.FillEllipse(m_QMAP.m_PlacePt.Brush, ptPlace.X - 4, ptPlace.Y - 4, 8, 8)
                Using placeFont As New Font("Arial", 10, FontStyle.Bold)
                    ' The label is the text after the first ")" in the point's name, trimmed. For
                    ' example, "4) Depot" shows "Depot". The name must contain a ")" for this
                    ' index to exist.
                    G.DrawString(m_QMAP.m_PlacePt.Name.Split(")")(1).Trim(), placeFont, m_QMAP.m_PlacePt.Brush, ptPlace.X, ptPlace.Y)
                End Using
            End If
        End If
        'DrawA Marker on RR Markers layer

        If Not m_QMAP.m_RRMarkerPt Is Nothing Then
            If Not m_QMAP.m_RRMarkerPt.Name Is Nothing Then
                Dim ptMarker As PointF = m_QMAP.m_RRMarkerPt.ToPixPointF(m_QMAP.m_MapCoords)
                G.FillEllipse(m_QMAP.m_RRMarkerPt.Brush, ptMarker.X - 4, ptMarker.Y - 4, 8, 8)
                Using markerFont As New Font("Arial", 10, FontStyle.Bold)
                    G.DrawString(m_QMAP.m_RRMarkerPt.Name.Split(")")(1).Trim(), markerFont, m_QMAP.m_RRMarkerPt.Brush, ptMarker.X, ptMarker.Y)
                End Using
            End If
        End If

        ' Railroad markers are always drawn as 8-pixel dots. Their names appear only below 5000
        ' altitude, while block labels further down still show at exactly 5000.
        For Each m As PolyMap.MapPoint In m_QMAP.m_RRMarkers
            Dim ptMarker As PointF = m.ToPixPointF(m_QMAP.m_MapCoords)
            G.FillEllipse(m.Brush, ptMarker.X - 4, ptMarker.Y - 4, 8, 8)
            If CDbl(pnlAltitude.Text) < 5000 Then
                Using markerFont As New Font("Arial", 10, FontStyle.Bold)
                    G.DrawString(m.Name.Trim(), markerFont, m.Brush, ptMarker.X, ptMarker.Y)
                End Using
            End If
        Next
        ' Street lines and cross-street lines are each drawn with the pen stored on the line.
        For Each MapLine As PolyMap.MapLine In m_QMAP.m_AllOfStreet
            G.DrawLines(MapLine.Pen, MapLine.ToMapPoints().ToPixPointF(m_QMAP.m_MapCoords))
        Next
        For Each MapLine As PolyMap.MapLine In m_QMAP.m_AllOfCross
            G.DrawLines(MapLine.Pen, MapLine.ToMapPoints().ToPixPointF(m_QMAP.m_MapCoords))
        Next
        Using redPen As New Pen(Color.Red, 3)
            ' Highlighted lines are drawn after the street layers, so the red overlay covers them.
            For Each MapLine As PolyMap.MapLine In m_QMAP.m_Highlighted
                G.DrawLines(redPen, MapLine.ToMapPoints().ToPixPointF(m_QMAP.m_MapCoords))
            Next
        End Using
        Using yellowPen As New Pen(Color.Yellow, 3)
            For Each b As BlockLabels In m_QMAP.m_Blocks
                G.DrawLines(yellowPen, b.line.ToMapPoints().ToPixPointF(m_QMAP.m_MapCoords))
            Next
        End Using
        If CDbl(pnlAltitude.Text) <= 5000 Then
            For Each b As BlockLabels In m_QMAP.m_Blocks
                Dim px As Single = b.point.ToPixPointF(m_QMAP.m_MapCoords).X
                Dim py As Single = b.point.ToPixPointF(m_QMAP.m_MapCoords).Y
                ' Each block label box is centred on its point. For example, a 40×12 box at pixel
                ' (100, 50) starts at (80, 44), and the text is drawn from the same corner.
                G.FillRectangle(b.fill, px - (b.rect.Width / 2), py - (b.rect.Height / 2), b.rect.Width, b.rect.Height)
                G.DrawString(b.text, b.font, b.brush, px - (b.rect.Width / 2), py - (b.rect.Height / 2))
            Next
        End If

        'Draw Closest Grid
        If Not m_QMAP.m_GridFound.Name Is Nothing Then
            ' Only the first part of the found grid is outlined in red.
            Dim ptf() As PointF = (m_QMAP.m_GridFound.Parts.Part(0).ToPixPointF(m_QMAP.m_MapCoords))
            Using redPen As New Pen(Color.Red, 3)
                G.DrawPolygon(redPen, ptf)
            End Using
            If CDbl(pnlAltitude.Text) < 5000 Then

                Map_DrawTextGD(m_QMAP.m_GridFound, G)
            End If

        End If
        'Draw All Grid Lines
        For Each m As PolyMap.MapPoly In m_QMAP.m_Grids
            ' Grid outlines are drawn after the found grid and with each grid's own pen, so they
            ' paint over the red outline wherever the two overlap.
            For Each PolyPoints As PolyMap.MapPoints In m.Parts.Part
                G.DrawPolygon(m.Pen, PolyPoints.ToPixPointF(m_QMAP.m_MapCoords))
            Next
            If CDbl(pnlAltitude.Text) < 5000 Then
                Map_DrawTextGD(m, G)
            End If
        Next
        'Draw Selected Grids
        For Each m As PolyMap.MapPoly In m_QMAP.m_GridsSelected
            For Each PolyPoints As PolyMap.MapPoints In m.Parts.Part
                G.DrawPolygon(m.Pen, PolyPoints.ToPixPointF(m_QMAP.m_MapCoords))
                ' A selected grid is hatched only when a hatch brush is set on it. Selected areas
                ' below are always filled.
                If Not m.HatchBrush Is Nothing Then
                    G.FillPolygon(m.HatchBrush, PolyPoints.ToPixPointF(m_QMAP.m_MapCoords))
                End If
            Next
        Next
        'Draw Selected Areas
        For Each m As PolyMap.MapPoly In m_QMAP.m_AreaSelected
            For Each mp As PolyMap.MapPoints In m.Parts.Part
                Dim ptArray() As PointF = mp.ToPixPointF(m_QMAP.m_MapCoords)
                G.DrawPolygon(m.Pen, ptArray)
                G.FillPolygon(m.HatchBrush, ptArray)
            Next
        Next

        For Each bullPoly As PolyMap.MapPoly In m_QMAP.m_Bullseye
            For Each mp As PolyMap.MapPoints In bullPoly.Parts.Part
                ' Bullseye rings use the pen stored on each ring rather than a pen on the polygon.
                G.DrawPolygon(mp.Pen, mp.ToPixPointF(m_QMAP.m_MapCoords))
            Next
        Next
        ' The measuring line is drawn only when it has parts.
        If Not m_QMAP.m_DistanceDraw.Parts.Part Is Nothing Then
            Using navyPen As New Pen(Color.Navy, 3)
                G.DrawLines(navyPen, m_QMAP.m_DistanceDraw.ToMapPoints.ToPixPointF(m_QMAP.m_MapCoords))
            End Using
        End If
        If m_QMAP.m_DrawLatLong Then
            ' Latitude and longitude lines are drawn last, so they sit on top of every other
            ' layer.
            DrawLatLongLines(G)
        End If

        ' The cursor saved at the start is restored.
        Cursor.Current = oldCursor
    End Sub

    ''' <summary>
    ''' The label is drawn at the top-left of the polygon's extent for the current view, over a
    ''' white box sized by measuring the text inside a 100×200 layout area. An empty label falls
    ''' back to the polygon's name.
    ''' </summary>
    Private Sub Map_DrawTextGD(ByRef gd As PolyMap.MapPoly, ByRef G As System.Drawing.Graphics, Optional ByVal label As String = "")
        Dim font As New Font("Arial", 8, FontStyle.Bold)
        Dim sz As New SizeF()
        Dim m_rect As New SizeF(100, 200)
        Dim m_strFormat As New StringFormat
        Dim Number_Of_Chars_Fitted As Integer
        Dim Number_Of_Lines_Filled As Integer
        Dim tempmaprect As PolyMap.MapRect
        tempmaprect = gd.Extent(m_QMAP.m_MapCoords)
        Dim x As Single = tempmaprect.Left
        Dim y As Single = tempmaprect.Top
        If label.Length = 0 Then
            label = gd.Name
        End If
        sz = G.MeasureString(label, font, m_rect, m_strFormat, Number_Of_Chars_Fitted, Number_Of_Lines_Filled)

        Using whiteBrush As New SolidBrush(Color.White), blackBrush As New SolidBrush(Color.Black)
            G.FillRectangle(whiteBrush, x, y, sz.Width, sz.Height)
            G.DrawString(label, font, blackBrush, x, y)
        End Using
        font.Dispose()
    End Sub


    ''' <summary>
    ''' Each space-separated word gets an upper-case first letter and lower-case rest. Empty words
    ''' from repeated spaces are kept, so the spacing is unchanged. Then the letter after every "O'"
    ''' is raised. For example, "o'neil AVE" becomes "O'neil Ave" and then "O'Neil Ave".
    ''' </summary>
    Private Function Proper(ByVal st As String)
        Dim tempparts() As String = st.Split(" ")
        Dim i As Long
        For i = 0 To UBound(tempparts)
            If tempparts(i).Length > 0 Then
                tempparts(i) = tempparts(i).Substring(0, 1).ToUpper + tempparts(i).Substring(1).ToLower
            End If
        Next
        Dim tempstring = Join(tempparts, " ")
        Dim starti As Integer = 0
        Dim ip As Integer
        Do
            ip = tempstring.IndexOf("O'", starti)
            If ip = -1 Then
                Exit Do
            End If
            If ip + 2 >= tempstring.Length Then
                Exit Do
            End If
            ' Replace changes every copy of that three-character sequence at once. The search then
            ' resumes one character past the match, and the loop stops when no "O'" is left or one
            ' ends the string.
            tempstring = tempstring.Replace("O'" & tempstring.Substring(ip + 2, 1), "O'" & tempstring.Substring(ip + 2, 1).ToUpper)
            starti = ip + 1
        Loop
        Return tempstring
    End Function

#Region "Searches"
    ''' <summary>
    ''' The search text is sent to the remote command interface in one of two query forms, and the
    ''' items after the leading status token fill the results list.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        If Search.Text.Trim.Length = 0 Then
            MsgBox("Must enter something to search for!")
            Exit Sub
        End If

        Dim tempparts() As String = Search.Text.Split(" ")
        Dim ReturnStr As String
        ReturnStr = ""
        ' A single numeric word is treated as a street number. The reply is rebuilt as "OK;"
        ' followed by each name once, so "OK;A;B;A" becomes "OK;A;B;".
        If tempparts.Length = 1 AndAlso IsNumeric(tempparts(0)) Then
            ReturnStr = m_AppData.m_Lanletra.GetCommand("QMBulk;searchattribs;" & State.Text & ";" & County.Text & ";roads;fullname;strnum='" & tempparts(0) & "' order by fullname;False", True)
            tempparts = ReturnStr.Split(";")
            ReturnStr = "OK;"
            For i = 1 To tempparts.Length - 1
                ' Matching ";name;" against the rebuilt string, which always ends in ";", stops
                ' one name from matching inside a longer one.
                If ReturnStr.IndexOf(";" & tempparts(i) & ";") = -1 Then
                    ReturnStr = ReturnStr & tempparts(i) & ";"
                End If
            Next
        Else
            ' The text is wrapped in wildcards unless the user typed a "*" themselves. For
            ' example, "main st" becomes "*Main St*".
            Dim temppart As String = Proper(Search.Text)
            If temppart.IndexOf("*") = -1 Then
                temppart = "*" & Proper(Search.Text.Trim) & "*"
            End If
            ReturnStr = m_AppData.m_Lanletra.GetCommand("QMBulk;instrattribs;" & State.Text & ";" & County.Text & ";roads;fullname;fullname;" & _
                temppart & ";False;True", True)
        End If

        tempparts = ReturnStr.Split(";")
        ' A reply counts as a hit only when its first token is OK and the second is not blank.
        ' Blank tokens are skipped when the list is filled.
        If tempparts.Length > 1 AndAlso tempparts(0) = "OK" AndAlso tempparts(1).Trim.Length > 0 Then
            'Fill Results Window
            Searches.Items.Clear()
            Searches.BeginUpdate()
            For i = 1 To tempparts.Length - 1
                If tempparts(i).Trim.Length > 0 Then
                    Searches.Items.Add(tempparts(i))
                End If
            Next
            Searches.EndUpdate()
        Else
            'Failed Search Notice
            MsgBox(Search.Text & " not found!")
        End If
    End Sub

    ' Select a single street to display on the map
    Private Sub Searches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Searches.Click
        If Searches.SelectedIndex = -1 Then Exit Sub

        Dim result As String = CStr(Searches.Items(Searches.SelectedIndex))
        ' The chosen name is sent with its single quotes doubled, so it fits inside the quoted
        ' fullname value. The address-range fields are requested along with the shapes.
        Dim ReturnStr As String = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & State.Text & ";" & County.Text & ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fullname='" & result.Replace("'", "''") & "';-1", True)
        Dim tempparts() As String = ReturnStr.Split(";")
        If tempparts.Length <= 1 OrElse (Not tempparts(0) = "OK" OrElse tempparts(1).Trim.Length = 0) Then
            ' If the full-name lookup fails, the abbreviation helper fills its nme field from the
            ' result, and the search is retried against fename. A second failure ends the handler.
            m_QMAP.m_abbr.abbr(result)
            MsgBox(result & " not found, trying " & m_QMAP.m_abbr.nme)
            ReturnStr = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & State.Text & ";" & County.Text & ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fename='" & m_QMAP.m_abbr.nme.Replace("'", "''") & "';True", True)
            tempparts = ReturnStr.Split(";")
            If tempparts.Length <= 1 OrElse (Not tempparts(0) = "OK" OrElse tempparts(1).Trim.Length = 0) Then
                MsgBox(m_QMAP.m_abbr.nme & " not found!")
                Exit Sub
            End If
        End If

        Streets2.Items.Clear()
        Streets2.BeginUpdate()
        m_QMAP.m_Streets2List = New Collection
        Dim arr As New ArrayList
        'Fill Results Window
        For i = 1 To tempparts.Length - 1
            arr.Add(tempparts(i))
        Next
        ' Result tokens are sorted as strings before numbering. Each token builds a line named
        ' with its position and the text before its first comma. For example, the first token
        ' "Main St,100,198" becomes "1) Main St".
        arr.Sort()
        For i = 0 To arr.Count - 1
            Dim mL As New PolyMap.MapLine(CStr(arr(i)))
            mL.Name = (i + 1) & ") " & arr(i).Split(",")(0)
            ' The numbered prefix keeps every collection key unique, even when two segments share
            ' a street name.
            m_QMAP.m_Streets2List.Add(mL, mL.Name)
            Streets2.Items.Add((mL.Name))
        Next
        Streets2.EndUpdate()
    End Sub

#End Region


End Class
