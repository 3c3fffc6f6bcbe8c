' Drives the map tools of the ticket form: grid selection, street, cross-street and grid overlays,
' zooming to a selected area or to selected grids, distance mode, jumping to a typed
' latitude/longitude, and a labelled latitude/longitude grid. Each lookup builds a
' semicolon-separated command, sends it through m_AppData.m_Lanletra.GetCommand and splits the
' reply on ";". The reply is used only when its first field is "OK"; each later field becomes one
' shape. Results go into collections on m_QMAP, and Map.Refresh is called so the map repaints from
' them. Address_Validating strips semicolons from the inputs so typed text cannot add fields to
' these commands.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes the selected grid name from the list and from m_GridsSelected, which
    ''' btnGridSearchAdd_Click keys by grid name, so the list text can serve as the key.
    ''' </summary>
    Private Sub btnGridDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGridDelete.Click
        If lstGridsSelected.SelectedIndex() = -1 Then Exit Sub
        ' Clearing the selected area makes ZOOM_AREA return False until a new area is chosen.
        m_QMAP.m_AreaSelected = New Collection
        Dim sGrid As String = lstGridsSelected.Items(lstGridsSelected.SelectedIndex())
        Dim bRemoved As Boolean
        ' RemoveAt shifts the later items down, and the For bound is fixed when the loop starts.
        ' The scan therefore restarts after each removal and stops only on a pass that removes
        ' nothing. Every entry matching the selected text is removed.
        Do
            bRemoved = False
            For C As Integer = 0 To lstGridsSelected.Items.Count() - 1
                If CStr(lstGridsSelected.Items.Item(C)) = sGrid Then
                    lstGridsSelected.Items.RemoveAt(C)
                    bRemoved = True
                    Exit For
                End If
            Next
        Loop While bRemoved
        m_QMAP.m_GridsSelected.Remove(sGrid)
        Me.Map.Refresh()
    End Sub

    ''' <summary>
    ''' Takes the grid name from the selected search result, refuses it if it is already listed,
    ''' then asks the service for grids with that exact name and adds each returned polygon,
    ''' outlined and hatched in orange.
    ''' </summary>
    Private Sub btnGridSearchAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGridSearchAdd.Click
        If Me.GridList.SelectedIndex() = -1 Then Exit Sub
        ' Only the text before the first comma is the name, so an item "A12,xyz" gives "A12".
        Dim sGrid As String = GridList.Items.Item(GridList.SelectedIndex()).split(",")(0)
        For Each grd As String In lstGridsSelected.Items
            If grd = sGrid Then
                MsgBox("Grid already in list!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Next
        m_QMAP.m_AreaSelected = New Collection      ' Remove previous selected area
        ' This blank-name check runs only after the area selection has already been cleared.
        If sGrid.Trim.Length = 0 Then Exit Sub
        ' Single quotes are doubled so the name can sit inside the quoted name='...' filter; State
        ' and County pick which data set is searched.
        Dim cmd As Object = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & State.Text & ";" & County.Text & ";grids;name;name='" & sGrid.Replace("'", "''") & "';False", True)
        Dim vals() As String = cmd.split(";")
        ' A reply of "OK;" with an empty second field means no match, so nothing is added and the
        ' map is not refreshed.
        If vals.Length > 1 Then
            If vals(0) = "OK" Then
                If vals(1).Trim.Length > 0 Then
                    For I As Integer = 1 To vals.Length - 1
                        Dim pply As PolyMap.MapPoly = New PolyMap.MapPoly(vals(I))
                        pply.Pen = New Drawing.Pen(Color.Orange, 3)
                        pply.HatchBrush = New Drawing.Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent20, Color.Orange, Color.Transparent)
                        Try
                            ' Collection.Add throws when the key already exists, so the list entry
                            ' on the next line is skipped for a duplicate name and only the
                            ' warning is shown.
                            m_QMAP.m_GridsSelected.Add(Item:=pply, Key:=pply.Name)
                            lstGridsSelected.Items.Add(pply.Name)   ' Add to selected list
                        Catch ex As Exception
                            MsgBox("Warning, this grid (" & pply.Name & ") is a duplicate.  Selected grids(s) may appear incorrectly.", MsgBoxStyle.Exclamation)
                        End Try
                    Next
                    Me.Map.Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Serves both copy buttons; sender decides which field is copied into Search.
    ''' </summary>
    Private Sub btnCopyFromStreet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyFromCross.Click, btnCopyFromStreet.Click
        If sender Is btnCopyFromStreet Then
            Search.Text = Street.Text
        ElseIf sender Is btnCopyFromCross Then
            Search.Text = Cross.Text
        End If
    End Sub

    Private Sub btnCopyFromPlace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyFromPlace.Click
        PlaceSearch.Text = Place.Text
    End Sub

    Private Sub btnCopyToPlace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyToPlace.Click
        If PlaceList.SelectedIndex = -1 Then Exit Sub ' No selection
        Dim s As String = PlaceList.Items(PlaceList.SelectedIndex)
        ' Keeps the text after the first ")", so "3) Main St" gives "Main St"; with no ")" IndexOf
        ' returns -1, the start index becomes 0, and the whole trimmed string is kept.
        Place.Text = s.Substring(s.IndexOf(")") + 1).Trim
    End Sub

    ''' <summary>
    ''' Acts as a toggle: if street lines are already shown, the click only clears them; otherwise
    ''' roads whose fullname equals the proper-cased street are fetched and drawn.
    ''' </summary>
    Private Sub btnStreet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStreet.Click
        If Street.Text.Trim.Length = 0 Then
            MsgBox("Must have a street!")
            Exit Sub
        End If
        If m_QMAP.m_AllOfStreet.Count > 0 Then
            m_QMAP.m_AllOfStreet = New Collection
            Map.Refresh()
        Else
            ' The street is passed through m_abbr.Proper before quoting, so the search and the
            ' "not found" messages use the same form of the name.
            Dim cmd As String = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & State.Text & ";" & County.Text & ";roads;;fullname='" & m_QMAP.m_abbr.Proper(Street.Text).replace("'", "''") & "';False", True)
            Dim vals() As String = cmd.Split(";")
            If vals.Length > 1 Then
                If vals(0) = "OK" Then
                    If vals(1).Trim.Length > 0 Then
                        m_QMAP.m_AllOfStreet = New Collection
                        ' Each returned record becomes one MediumSeaGreen line; the collection is
                        ' rebuilt only when at least one record came back.
                        For I As Integer = 1 To vals.Length - 1
                            Dim line As PolyMap.MapLine = New PolyMap.MapLine(vals(I))
                            line.Pen = New Pen(Color.MediumSeaGreen, 3)
                            m_QMAP.m_AllOfStreet.Add(line)
                        Next
                        Map.Refresh()
                    Else
                        MsgBox("Street " & m_QMAP.m_abbr.Proper(Street.Text) & " not found!")
                    End If
                Else
                    MsgBox("Street " & m_QMAP.m_abbr.Proper(Street.Text) & " not found!")
                End If
            Else
                MsgBox("Street " & m_QMAP.m_abbr.Proper(Street.Text) & " not found!")
            End If
        End If
    End Sub

    Private Sub btnStreets_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStreets.Click
        ' pnlAltitude holds the current altitude as text; above 1000 the street list is refused,
        ' and CDbl throws if the text is not numeric.
        If CDbl(pnlAltitude.Text) > 1000 Then
            MsgBox("Must be at zoom level 1 or 2!")
            Exit Sub
        End If
        ' Fetches named roads inside the current view, passing Top, Bottom, Left and Right of
        ' m_MapCoords as the box, with fullname and the four address-range fields per record.
        Dim cmd As String = m_AppData.m_Lanletra.GetCommand("QMBulk;getshapes;" & State.Text & ";" & County.Text & ";Roads;fullname:fraddl:toaddl:fraddr:toaddr;fullname<>'';" & m_QMAP.m_MapCoords.Top & ";" & m_QMAP.m_MapCoords.Bottom & ";" & m_QMAP.m_MapCoords.Left & ";" & m_QMAP.m_MapCoords.Right & ";True", True)
        Dim vals() As String = cmd.Split(";")
        If vals.Length > 1 Then
            If vals(0) = "OK" Then
                If vals(1).Trim.Length > 0 Then
                    Dim aList As ArrayList = New ArrayList
                    For I As Integer = 1 To vals.Length - 1
                        aList.Add(vals(I))
                    Next
                    ' Records are sorted as raw strings, so the order follows the leading name
                    ' field before numbering.
                    aList.Sort()
                    Me.Streets.Items.Clear()
                    Me.Streets.BeginUpdate()
                    m_QMAP.m_StreetsList = New Collection
                    For I As Integer = 0 To aList.Count - 1
                        Dim strt As PolyMap.MapLine = New PolyMap.MapLine(CStr(aList.Item(I)))
                        ' The "n) " prefix makes each key unique, so repeated street names do not
                        ' throw on Add; e.g. the second sorted record "Main St,..." becomes "2)
                        ' Main St".
                        strt.Name = CStr(I + 1) & ") " & aList.Item(I).Split(",")(0)
                        m_QMAP.m_StreetsList.Add(strt, strt.Name)
                        Me.Streets.Items.Add(strt.Name)
                    Next
                    Me.Streets.EndUpdate()
                Else
                    MsgBox("No streets found in current view!")
                End If
            Else
                MsgBox("No streets found in current view!")
            End If
        Else
            MsgBox("No streets found in current view!")
        End If
    End Sub

    ''' <summary>
    ''' Same toggle and search as btnStreet_Click, but for the cross street, stored in m_AllOfCross
    ''' and drawn in green.
    ''' </summary>
    Private Sub btnCross_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCross.Click
        If Cross.Text.Trim.Length = 0 Then
            MsgBox("Must enter a cross street!")
            Exit Sub
        End If
        If m_QMAP.m_AllOfCross.Count > 0 Then
            m_QMAP.m_AllOfCross = New Collection
            Map.Refresh()
        Else
            Dim cmd As String = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & State.Text & ";" & County.Text & ";roads;;fullname='" & m_QMAP.m_abbr.Proper(Cross.Text).replace("'", "''") & "';False", True)
            Dim vals() As String = cmd.Split(";")
            If vals.Length > 1 Then
                If vals(0) = "OK" Then
                    If vals(1).Trim.Length > 0 Then
                        m_QMAP.m_AllOfCross = New Collection
                        For I As Integer = 1 To vals.Length - 1
                            Dim line As PolyMap.MapLine = New PolyMap.MapLine(vals(I))
                            line.Pen = New Pen(Color.Green, 3)
                            m_QMAP.m_AllOfCross.Add(line)
                        Next
                        Map.Refresh()
                    Else
                        MsgBox("Cross " & m_QMAP.m_abbr.Proper(Cross.Text) & " not found!")
                    End If
                Else
                    MsgBox("Cross " & m_QMAP.m_abbr.Proper(Cross.Text) & " not found!")
                End If
            Else
                MsgBox("Cross " & m_QMAP.m_abbr.Proper(Cross.Text) & " not found!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggle: a click while grids are shown clears them; otherwise grids in the current view are
    ''' fetched, but only at altitude 5000 or below.
    ''' </summary>
    Private Sub btnGrids_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGrids.Click
        If m_QMAP.m_Grids.Count > 0 Then
            m_QMAP.m_Grids = New Collection
            Map.Refresh()
            Exit Sub
        End If
        If CDbl(pnlAltitude.Text) > 5000 Then
            ' Resets the map tool buttons through the btnMove path before reporting the zoom
            ' limit.
            ResetMapButtons(btnMove, New System.EventArgs)
            MsgBox("Must be at map zoom level 5 or lower to display grids", MsgBoxStyle.Exclamation)
            Map.Refresh()
            Exit Sub
        End If
        Dim cmd As String = m_AppData.m_Lanletra.GetCommand("QMBulk;getshapes;" & State.Text & ";" & County.Text & ";Grids;name;;" & m_QMAP.m_MapCoords.Top & ";" & m_QMAP.m_MapCoords.Bottom & ";" & m_QMAP.m_MapCoords.Left & ";" & m_QMAP.m_MapCoords.Right & ";False", True)
        Dim vals() As String = cmd.Split(";")
        If vals.Length > 1 Then
            If vals(0) = "OK" Then
                If vals(1).Trim.Length > 0 Then
                    ' The old grid set is replaced only when records came back; every failure path
                    ' still refreshes the map.
                    m_QMAP.m_Grids = New Collection
                    For I As Integer = 1 To vals.Length - 1
                        Dim pply As PolyMap.MapPoly = New PolyMap.MapPoly(vals(I))
                        pply.Pen = New Drawing.Pen(Color.Red, 3)
                        m_QMAP.m_Grids.Add(Item:=pply)
                    Next
                    Map.Refresh()
                Else
                    MsgBox("No grids found in the current view!")
                    Map.Refresh()
                End If
            Else
                MsgBox("No grids found in the current view!")
                Map.Refresh()
            End If
        Else
            MsgBox("No grids found in the current view!")
            Map.Refresh()
        End If
    End Sub

    Private Sub btnArea_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnArea.Click
        ZOOM_AREA()
    End Sub

    ''' <summary>
    ''' Zooms to the combined extent of all polygons in m_AreaSelected and returns True, or returns
    ''' False when nothing is selected. The box starts from item 1 (Collection is 1-based), and
    ''' adding it again in the loop leaves it unchanged. Altitude is the box height in miles times
    ''' 1609.344 metres per mile times a 1.2 margin, at least 500: a 0.5 mile high box gives
    ''' 0.5*1609.344*1.2 = 965.6, rounded to 966; a 0.2 mile box gives 386, raised to 500.
    ''' </summary>
    Public Function ZOOM_AREA() As Boolean
        If m_QMAP.m_AreaSelected.Count > 0 Then
            Dim r As PolyMap.MapRect = New PolyMap.MapRect(m_QMAP.m_AreaSelected.Item(1).extent)
            For Each p As PolyMap.MapPoly In m_QMAP.m_AreaSelected
                r = r.Add(p.Extent)
            Next
            AltitudeButtonsOff()
            pnlAltitude.Text = CStr(Math.Max(500, Math.Round(r.HeightInMiles() * 1609.344 * 1.2)))
            m_AppData.m_Lanletra.QuickMapZoom(State.Text, County.Text, r.Center.Y, r.Center.X, CStr(pnlAltitude.Text), Me.Map, m_QMAP.m_MapCoords)
            Return True
        End If
        Return False
    End Function

    Private Sub btnGridZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGridZoom.Click
        ZOOM_GRIDS()
    End Sub

    ''' <summary>
    ''' Same as ZOOM_AREA but over m_GridsSelected, so the view fits every selected grid with the
    ''' same altitude rule.
    ''' </summary>
    Private Function ZOOM_GRIDS() As Boolean
        If m_QMAP.m_GridsSelected.Count > 0 Then
            Dim r As PolyMap.MapRect = New PolyMap.MapRect(m_QMAP.m_GridsSelected.Item(1).extent)
            For Each p As PolyMap.MapPoly In m_QMAP.m_GridsSelected
                r = r.Add(p.Extent)
            Next
            AltitudeButtonsOff()
            pnlAltitude.Text = CStr(Math.Max(500, Math.Round(r.HeightInMiles() * 1609.344 * 1.2)))
            m_AppData.m_Lanletra.QuickMapZoom(State.Text, County.Text, r.Center.Y, r.Center.X, CStr(pnlAltitude.Text), Me.Map, m_QMAP.m_MapCoords)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Starts distance mode with an empty set of distances and a new line; m_pDraw is a Graphics
    ''' from Map.CreateGraphics so drawing can happen on the control outside a paint event.
    ''' </summary>
    Private Sub btnDistance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDistance.Click
        m_QMAP.m_DistanceOn = True
        m_QMAP.m_Distances = New Collection
        m_QMAP.m_DistanceDraw = New PolyMap.MapLine
        m_QMAP.m_pDraw = Map.CreateGraphics
    End Sub

    Private Sub btnJumpToLatLong_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnJumpToLatLong.Click
        ' Both fields must be numeric; the zoom keeps the current altitude, and the marker is
        ' built with longitude as X first and latitude as Y second.
        If IsNumeric(JumpToLat.Text) And IsNumeric(JumpToLong.Text) Then
            m_AppData.m_Lanletra.QuickMapZoom(State.Text, County.Text, CDbl(JumpToLat.Text), CDbl(JumpToLong.Text), CStr(pnlAltitude.Text), Me.Map, m_QMAP.m_MapCoords)
            m_QMAP.m_JumpToLatLongPoint = New PolyMap.MapPoint(CDbl(JumpToLong.Text), CDbl(JumpToLat.Text), "JumpToLatLong")
            Map.Refresh()
        End If
    End Sub

    Private Sub btnJumpToLatLongClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnJumpToLatLongClear.Click
        ' Hides the marker but keeps the typed coordinates, so the jump can be repeated.
        m_QMAP.m_JumpToLatLongPoint = New PolyMap.MapPoint
        Map.Refresh()
    End Sub

    Private Sub btnJumpToLatLongRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnJumpToLatLongRemove.Click
        ' Unlike the clear button, this also empties both coordinate fields.
        JumpToLat.Text = ""
        JumpToLong.Text = ""
        m_QMAP.m_JumpToLatLongPoint = New PolyMap.MapPoint
        Map.Refresh()
    End Sub

    Private Sub btnDisplayLatLong_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisplayLatLong.Click
        m_QMAP.m_DrawLatLong = Not m_QMAP.m_DrawLatLong
        Map.Refresh()
    End Sub

    ''' <summary>
    ''' Draws latitude and longitude lines with degree-minute-second labels over the view. Spacing
    ''' is chosen from the view width in degrees; the thresholds double at each step, and in the
    ''' first six cases the spacing is a quarter of the threshold. For a width of 0.01 degrees the
    ''' third case applies, giving 0.0041667 degrees (15 seconds of arc) between lines.
    ''' </summary>
    Private Sub DrawLatLongLines(ByRef G As Graphics)
        ' A zero width means the map coordinates are not set, and the drawing loops would have no
        ' range to cover.
        If m_QMAP.m_MapCoords.Width = 0 Then Exit Sub
        Dim adjust As Double
        Select Case m_QMAP.m_MapCoords.Width
            Case Is <= 0.004166666666666667
                adjust = 0.0010416666666666667
            Case Is <= 0.008333333333333333
                adjust = 0.0020833333333333333
            Case Is <= 0.016666666666666666
                adjust = 0.004166666666666667
            Case Is <= 0.03333333333333333
                adjust = 0.008333333333333333
            Case Is <= 0.06666666666666667
                adjust = 0.016666666666666666
            Case Is <= 0.13333333333333333
                adjust = 0.03333333333333333
            Case Is <= 0.3076923076923077    '0.30769
                adjust = 0.06666666666666667
            Case Is <= 0.6153846153846154    '0.61538
                adjust = 0.13333333333333333
            Case Else
                adjust = 0.5
        End Select
        ' Do vert lines
        Dim xb As String = m_QMAP.m_MapCoords.DegreesToDDMMSS(m_QMAP.m_MapCoords.Left - 0.016666666666666666)
        Dim xbp() As String = xb.Split(";")
        xbp(2) = "0"
        Dim x1 As Double = m_QMAP.m_MapCoords.DDMMSStoDegrees(Join(xbp, ";"))
        ' Lines run until one minute past the right edge; each vertical line spans the full view
        ' from Top to Bottom at longitude xd.
        For xd As Double = x1 To m_QMAP.m_MapCoords.Right + 0.016666666666666666 Step adjust
            Dim dln As PolyMap.MapLine = New PolyMap.MapLine(xd, m_QMAP.m_MapCoords.Top, xd, m_QMAP.m_MapCoords.Bottom, "")
            dln.Pen = New Pen(Color.DarkBlue)
            dln.Pen.Width = 2
            Dim d() As String = m_QMAP.m_MapCoords.DegreesToDDMMSS(xd).Split(";")
            ' Labels read as degrees, a space, minutes with ' and seconds with ", taken from the
            ' three parts returned by DegreesToDDMMSS.
            dln.Name = d(0) & " " & d(1) & "'" & d(2) & """"
            G.DrawLines(dln.Pen, dln.ToMapPoints.ToPixPointF(m_QMAP.m_MapCoords))
            ' The label is placed at the line's left/top extent in pixels, shifted 10 pixels right
            ' so it does not sit on the line.
            Dim dpt As PolyMap.MapPoint = New PolyMap.MapPoint(dln.Extent.Left, dln.Extent.Top, "")
            Dim pt As PointF = dpt.ToPixPointF(m_QMAP.m_MapCoords)
            Using fnt As New Font("Arial", 10, FontStyle.Bold), br As New SolidBrush(dln.Pen.Color)
                G.DrawString(dln.Name, fnt, br, pt.X + 10, pt.Y)
            End Using
            ' A new pen is made for each line, so it is disposed at the end of each pass.
            dln.Pen.Dispose()
        Next
        ' Do horz lines
        xb = m_QMAP.m_MapCoords.DegreesToDDMMSS(m_QMAP.m_MapCoords.Bottom - 0.016666666666666666)
        xbp = xb.Split(";")
        xbp(2) = "0"
        x1 = m_QMAP.m_MapCoords.DDMMSStoDegrees(Join(xbp, ";"))
        For xd As Double = x1 To m_QMAP.m_MapCoords.Top + 0.016666666666666666 Step adjust
            Dim dln As PolyMap.MapLine = New PolyMap.MapLine(m_QMAP.m_MapCoords.Left, xd, m_QMAP.m_MapCoords.Right, xd, "")
            dln.Pen = New Pen(Color.DarkBlue)
            dln.Pen.Width = 2
            Dim d() As String = m_QMAP.m_MapCoords.DegreesToDDMMSS(xd).Split(";")
            dln.Name = d(0) & " " & d(1) & "'" & d(2) & """"
            G.DrawLines(dln.Pen, dln.ToMapPoints.ToPixPointF(m_QMAP.m_MapCoords))
            Dim dpt As PolyMap.MapPoint = New PolyMap.MapPoint(dln.Extent.Left, dln.Extent.Top, "")
            Dim pt As PointF = dpt.ToPixPointF(m_QMAP.m_MapCoords)
            Using fnt As New Font("Arial", 10, FontStyle.Bold), br As New SolidBrush(dln.Pen.Color)
                G.DrawString(dln.Name, fnt, br, pt.X + 10, pt.Y)
            End Using
            dln.Pen.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Removes every ";" from these inputs, because their text is joined into ";"-separated service
    ''' commands and split replies; sender.text is late-bound, which Option Strict Off allows.
    ''' </summary>
    Private Sub Address_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Cross.Validating, Address.Validating, Street.Validating, State.Validating, County.Validating, Place.Validating, Search.Validating, GridSearch.Validating, PlaceSearch.Validating, JumpToLat.Validating, JumpToLong.Validating
        sender.text = sender.text.replace(";", "")
    End Sub

End Class
