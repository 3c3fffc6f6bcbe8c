' Event handlers for a ticket form that load parcel polygons, railroad milepost markers and ortho
' images onto a map control, and let the user search them. Each query builds a semicolon-delimited
' "QMBulk" command for m_AppData.m_Lanletra.GetCommand. Each reply must start with an "OK" field,
' followed by one record per shape. Those records become MapPoly or MapPoint objects held on
' m_QMAP, and then Map.Refresh redraws the control. Searches fill a list box and a keyed
' Collection in the same order, so list index i matches collection item i + 1. Selecting an entry
' zooms the map to it, and a highlighted parcel can then be simplified, measured and made the
' selected area whose grids are listed.
Option Strict Off
Option Explicit On


Imports System.Drawing.Drawing2D

Partial Public Class FormTicketDisplay
	Inherits System.Windows.Forms.Form


#Region " PARCELS "

    Private Sub BtnParcelShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParcelShow.Click

        ' The altitude text is read as a number, so 1000 still passes while 1000.5 is refused.
        If CDbl(pnlAltitude.Text) > 1000 Then
            MsgBox("Must be at map zoom level 2 or lower to display parcels", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' The layer name is built from the state and county codes held on m_QMAP, while the
        ' command itself also passes the State and County text boxes.
        Dim sLayer As String = "parcel" & m_QMAP.m_st & m_QMAP.m_co
        Dim sCmd As String

        Try
            ' Fields in order: verb getshapes, state, county, layer, attributes name:owner:class,
            ' an empty field, then the current view's top, bottom, left and right bounds and
            ' False. Any exception from GetCommand is reported as a missing layer.
            sCmd = m_AppData.m_Lanletra.GetCommand("QMBulk;getshapes;" & State.Text & ";" & County.Text & ";" & _
               sLayer & ";name:owner:class;;" & m_QMAP.m_MapCoords.Top & ";" & m_QMAP.m_MapCoords.Bottom & ";" & _
               m_QMAP.m_MapCoords.Left & ";" & m_QMAP.m_MapCoords.Right & ";False", True)
        Catch ex As Exception
            MsgBox("Parcel layer not found for this county!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
            Exit Sub
        End Try
        Dim sar() As String = sCmd.Split(";")
        ' A usable reply has at least two fields, the first exactly "OK" and the second non-blank.
        ' Otherwise the handler exits before touching m_Parcels, so parcels already shown stay on
        ' the map.
        If sar.Length <= 1 OrElse sar(0) <> "OK" OrElse sar(1).Trim.Length <= 0 Then
            MsgBox("No parcels found in the current view!")
            Exit Sub
        End If

        ' The list is replaced rather than appended to, so showing again discards the previous
        ' view's parcels.
        m_QMAP.m_Parcels = New ArrayList
        For i As Integer = 1 To sar.Length - 1
            Dim MapPoly As New TicketSearch.PolyMap.MapPoly(sar(i))
            MapPoly.Pen = New Pen(Color.LightGray, 3)
            m_QMAP.m_Parcels.Add(MapPoly)
        Next
        Me.Map.Refresh()

    End Sub

    Private Sub btnParcelHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParcelHide.Click

        ' Clearing both the drawn parcels and the highlight removes every parcel graphic on the
        ' next refresh.
        m_QMAP.m_Parcels = New ArrayList
        m_QMAP.m_ParcelHighlight = New TicketSearch.PolyMap.MapPoly

        Me.Map.Refresh()

    End Sub

    ''' <summary>
    ''' One handler serves three buttons; the sender picks the query, and all three share the reply
    ''' handling below.
    ''' </summary>
    Private Sub btnParcelSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParcelSearch.Click, btnParcelFind.Click, btnOwner.Click

        If txtParcelSearch.Text.Trim.Length = 0 Then
            MsgBox("Must enter at least one character!")
            Exit Sub
        End If

        Dim sLayer As String = "parcel" & m_QMAP.m_st & m_QMAP.m_co
        Dim sCmd As String

        If sender Is btnParcelFind Then
            Try
                ' Doubling single quotes keeps the input inside the like literal, e.g. O'NEIL
                ' becomes name like 'O''NEIL%'.
                sCmd = m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & _
                    State.Text & ";" & County.Text & ";" & sLayer & ";name:owner:class;name like '" & _
                    txtParcelSearch.Text.ToUpper.Replace("'", "''") & "%';False", True)
            Catch ex As Exception
                MsgBox("Parcel layer not found for this county!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
                Exit Sub
            End Try
        ElseIf sender Is btnParcelSearch Then
            Try
                ' This branch and the owner branch differ only in the field matched (name or
                ' owner). The text is trimmed and given a trailing asterisk, and the command ends
                ' with the flags False;True.
                sCmd = m_AppData.m_Lanletra.GetCommand("QMBulk;instrshapes;" & _
                    State.Text & ";" & County.Text & ";" & sLayer & ";name:owner:class;name;" & _
                    txtParcelSearch.Text.ToUpper.Trim & "*;False;True", True)
            Catch ex As Exception
                MsgBox("Parcel layer not found for this county!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
                Exit Sub
            End Try
        ElseIf sender Is btnOwner Then
            Try
                sCmd = m_AppData.m_Lanletra.GetCommand("QMBulk;instrshapes;" & _
                    State.Text & ";" & County.Text & ";" & sLayer & ";name:owner:class;owner;" & _
                    txtParcelSearch.Text.ToUpper.Trim & "*;False;True", True)
            Catch ex As Exception
                MsgBox("Parcel layer not found for this county!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
                Exit Sub
            End Try
        End If

        Dim sar() As String = sCmd.Split(";")
        If sar.Length <= 1 OrElse sar(0) <> "OK" OrElse sar(1).Trim.Length <= 0 Then
            MsgBox("Parcel " & txtParcelSearch.Text & " not found!")
            Exit Sub
        End If

        ' Records are sorted as plain strings, so a record starting "10 MAIN" comes before one
        ' starting "9 MAIN".
        Dim aList As New ArrayList
        For i As Integer = 1 To sar.Length - 1
            aList.Add(sar(i))
        Next
        aList.Sort()

        '--------------------------------------
        '    FILL LISTBOX
        '--------------------------------------

        ParcelList.Items.Clear()
        ' The collection key is the numbered display name. The number prefix keeps keys distinct
        ' even when two parcels have the same text, which a keyed Collection would otherwise
        ' reject.
        m_QMAP.m_ParcelPts = New Collection
        For i As Integer = 0 To aList.Count - 1
            Dim MapPt As New TicketSearch.PolyMap.MapPoly(CStr(aList(i)))
            ' The text before the first comma carries the colon-separated name, owner and class,
            ' giving names such as "2) 14 ELM:JONES:RES".
            MapPt.Name = CStr(i + 1) & ") " & aList.Item(i).split(",")(0)
            m_QMAP.m_ParcelPts.Add(MapPt, MapPt.Name, Nothing, Nothing)
            ParcelList.Items.Add(MapPt.Name)
        Next

        ' A single hit is selected automatically, which raises SelectedIndexChanged and zooms
        ' straight to it.
        If ParcelList.Items.Count = 1 Then
            ParcelList.SelectedIndex = 0
        End If

    End Sub

    Private Sub ParcelList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParcelList.SelectedIndexChanged

        If ParcelList.SelectedIndex = -1 Then Exit Sub

        ' Collection items are 1-based, so list index 0 is item 1.
        Dim SelectedParcelPoly As TicketSearch.PolyMap.MapPoly = m_QMAP.m_ParcelPts.Item(ParcelList.SelectedIndex + 1)
        For Each MapPoly As TicketSearch.PolyMap.MapPoly In m_QMAP.m_ParcelPts
            If SelectedParcelPoly.Name = MapPoly.Name Then
                Dim MapPt As New TicketSearch.PolyMap.MapPoint(MapPoly.Centroid, "")
                ' The map is recentred on the parcel's centroid at the current altitude.
                m_AppData.m_Lanletra.QuickMapZoom(State.Text, County.Text, MapPt.Y, MapPt.X, pnlAltitude.Text, Me.Map, m_QMAP.m_MapCoords)
                m_QMAP.m_ParcelHighlight = MapPoly
                ' For "2) 14 ELM:JONES:RES", sar(0) is "2) 14 ELM" and the part after ")" gives
                ' the name " 14 ELM", with owner JONES and class RES.
                Dim sar() As String = MapPoly.Name.Split(":")
                txtParcelName.Text = sar(0).Split(")")(1)
                txtParcelOwner.Text = sar(1)
                txtParcelClass.Text = sar(2)
                Me.Map.Refresh()
                Exit For
            End If
        Next

    End Sub

    Private Sub btnParcelCopyFromStreet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParcelCopyFromStreet.Click

        ' For address "12" and street "Oak St", the search text becomes "12 OAK ST".
        txtParcelSearch.Text = (Address.Text.Trim & " " & Street.Text.Trim).ToUpper.Trim

    End Sub

#End Region

#Region " RRMP "

    Private Sub BtnRRShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRRShow.Click

        ' Milepost markers are allowed up to altitude 5000, a wider range than parcels.
        If CDbl(pnlAltitude.Text) > 5000 Then
            MsgBox("Must be at map zoom level 5 or lower to display parcels", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim sLayer As String = "rrmp" & m_QMAP.m_st & m_QMAP.m_co
        Dim sCmd As String
        Try
            ' Same getshapes request as for parcels, but on the rrmp layer with the single
            ' attribute full_name.
            sCmd = m_AppData.m_Lanletra.GetCommand("QMBulk;getshapes;" & State.Text & ";" & County.Text & ";" & _
               sLayer & ";full_name;;" & m_QMAP.m_MapCoords.Top & ";" & m_QMAP.m_MapCoords.Bottom & ";" & _
               m_QMAP.m_MapCoords.Left & ";" & m_QMAP.m_MapCoords.Right & ";False", True)
        Catch ex As Exception
            MsgBox("Railroad Mileposts layer not found for this county!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
            Exit Sub
        End Try
        Dim sar() As String = sCmd.Split(";")
        If sar.Length <= 1 OrElse sar(0) <> "OK" OrElse sar(1).Trim.Length <= 0 Then
            MsgBox("No rr milepost markers found in the current view!")
            Exit Sub
        End If
        ' The markers list is only replaced after a valid reply, and every marker is drawn with a
        ' red brush.
        m_QMAP.m_RRMarkers = New ArrayList

        For i As Integer = 1 To sar.Length - 1
            Dim markr As New TicketSearch.PolyMap.MapPoint(sar(i))
            markr.Brush = New SolidBrush(Color.Red)
            m_QMAP.m_RRMarkers.Add(markr)
        Next
        Me.Map.Refresh()
    End Sub

    Private Sub btnFindRR_Search(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRRFind.Click, btnRRSearch.Click

        If txtRRSearch.Text.Trim.Length = 0 Then
            MsgBox("Must enter at least one character!")
            Exit Sub
        End If

        Dim sLayer As String = "rrmp" & m_QMAP.m_st & m_QMAP.m_co
        Dim sCmd As String

        ' Find builds a like clause with quotes doubled before Proper is applied. The Else branch
        ' serves btnRRSearch with the trimmed text and a trailing asterisk.
        If sender Is btnRRFind Then
            Try
                sCmd = m_AppData.m_Lanletra.GetCommand( _
                   "QMBulk;searchshapes;" & State.Text & ";" & County.Text & ";" & sLayer & ";full_name;full_name like '" & _
                   Proper(txtRRSearch.Text.Replace("'", "''")) & "%';False", True)
            Catch ex As Exception
                MsgBox("Railroad Mileposts layer not found for this county!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
                Exit Sub
            End Try
        Else
            Try
                sCmd = m_AppData.m_Lanletra.GetCommand( _
                    "QMBulk;instrshapes;" & State.Text & ";" & County.Text & ";" & sLayer & ";full_name;full_name;" & _
                   Proper(txtRRSearch.Text.Trim) & "*;False;True", True)
            Catch ex As Exception
                MsgBox("Railroad Milepost layer not found for this county!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly)
                Exit Sub
            End Try
        End If
        Dim sar() As String = sCmd.Split(";")
        If sar.Length <= 1 OrElse sar(0) <> "OK" OrElse sar(1).Trim.Length <= 0 Then
            MsgBox("Railroad Milepost " & txtRRSearch.Text & " not found!")
            Exit Sub
        End If
        Dim aList As New ArrayList
        For i As Integer = 1 To sar.Length - 1
            aList.Add(sar(i))
        Next
        aList.Sort()

        '--------------------------------------
        '    FILL LISTBOX
        '--------------------------------------

        RRMarkerList.Items.Clear()
        m_QMAP.m_RRMarkerPts = New Collection
        ' Markers are numbered and keyed exactly as parcels are, so the list and the collection
        ' stay in step.
        For i As Integer = 0 To aList.Count - 1
            Dim MapPt As New TicketSearch.PolyMap.MapPoint(CStr(aList(i)))
            MapPt.Name = CStr(i + 1) & ") " & aList.Item(i).split(",")(0)
            MapPt.Brush = New SolidBrush(Color.Red)
            m_QMAP.m_RRMarkerPts.Add(MapPt, MapPt.Name, Nothing, Nothing)
            RRMarkerList.Items.Add(MapPt.Name)
        Next

        If RRMarkerList.Items.Count = 1 Then
            RRMarkerList.SelectedIndex = 0
        End If

    End Sub

    Private Sub RRMarkerList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RRMarkerList.SelectedIndexChanged

        If RRMarkerList.SelectedIndex = -1 Then Exit Sub

        ' m_RRMarkerPt is one shared point, whose name, coordinates and brush are overwritten from
        ' the matching collection entry.
        m_QMAP.m_RRMarkerPt.Name = CStr(RRMarkerList.Items.Item(RRMarkerList.SelectedIndex))
        For Each MapPt As TicketSearch.PolyMap.MapPoint In m_QMAP.m_RRMarkerPts
            If m_QMAP.m_RRMarkerPt.Name = MapPt.Name Then
                m_QMAP.m_RRMarkerPt.X = MapPt.X
                m_QMAP.m_RRMarkerPt.Y = MapPt.Y
                m_QMAP.m_RRMarkerPt.Brush = MapPt.Brush
            End If
        Next

        ' The zoom comes before the pixel conversion below, so the flash circle is placed against
        ' the updated view bounds.
        m_AppData.m_Lanletra.QuickMapZoom(State.Text, County.Text, m_QMAP.m_RRMarkerPt.Y, m_QMAP.m_RRMarkerPt.X, pnlAltitude.Text, Me.Map, m_QMAP.m_MapCoords)

        ' Both flash paths are cleared first, so only the new marker is outlined.
        m_QMAP.m_FlashLn.Reset()
        m_QMAP.m_FlashPt.Reset()
        Dim ptf As PointF = m_QMAP.m_RRMarkerPt.ToPixPointF(m_QMAP.m_MapCoords)
        ' This adds an 8-pixel circle centred on the marker's pixel position.
        m_QMAP.m_FlashPt.AddEllipse(ptf.X - 4, ptf.Y - 4, 8, 8)
        ' HighLight runs on its own thread, so this handler returns without waiting for the flash.
        Dim flashThread As New System.Threading.Thread(AddressOf HighLight)
        flashThread.Start()

    End Sub

#End Region

#Region "AREA SELECT" 'Clicking Parcel

    Private Sub btnParcelUse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParcelUse.Click

        ' This exits when no parcel has been highlighted by a list selection.
        If m_QMAP.m_ParcelHighlight.Name Is Nothing Then Exit Sub

        Dim Area As Double
        Dim MapPoly As TicketSearch.PolyMap.MapPoly

        ' Shapes with more than 36 vertices are first simplified with tolerance 5e-6. If that
        ' still leaves more than 36, the original is simplified again with a tenfold coarser
        ' tolerance, and that result is kept whatever its count. Smaller shapes are simply copied.
        If m_QMAP.m_ParcelHighlight.ToMapPoints.Count > 36 Then
            MapPoly = New TicketSearch.PolyMap.MapPoly(m_QMAP.m_ParcelHighlight.Simplify(5 * 10 ^ -6))
            If MapPoly.ToMapPoints.Count > 36 Then
                MapPoly = New TicketSearch.PolyMap.MapPoly(m_QMAP.m_ParcelHighlight.Simplify(5 * 10 ^ -5))
            End If
        Else
            MapPoly = New TicketSearch.PolyMap.MapPoly(m_QMAP.m_ParcelHighlight)
        End If
        Area = MapPoly.AreaInMiles

        ' Areas of one square mile or more are refused. For an area of 0.25, the panel shows "0.25
        ' sq mi  6,969,572 sq ft" (0.25 × 27878288).
        If Area >= 1 Then
            MsgBox("Polygon is too big!")
            Exit Sub
        Else
            pnlInfo.Text = "Area= " & Format(Area, "#0.00 sq mi  ") & _
               Format(Area * 27878288, "##,###,##0 sq ft") & "  (" & MapPoly.ToMapPoints.Points.Length & " pts)"
        End If
        MapPoly.Pen = New Pen(Color.Blue, 3)
        MapPoly.HatchBrush = New HatchBrush(HatchStyle.Percent20, Color.Blue, Color.Transparent)

        ' The selected area is replaced by a one-item collection, so any earlier selection is
        ' dropped.
        m_QMAP.m_AreaSelected = New Collection
        m_QMAP.m_AreaSelected.Add(MapPoly)

        ' The grid list is rebuilt from the polygons that GetGridsForPoly returns, showing each
        ' grid's name.
        m_QMAP.m_GridsSelected = GetGridsForPoly(State.Text, County.Text, MapPoly)
        lstGridsSelected.Items.Clear()
        For Each SaidGrid As TicketSearch.PolyMap.MapPoly In m_QMAP.m_GridsSelected
            lstGridsSelected.Items.Add(SaidGrid.Name)
        Next

        Me.Map.Refresh()

    End Sub

#End Region

#Region " IMAGES "

    Private Sub btnImageShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImageShow.Click

        ' CInt rounds the altitude text, so 5000.4 still passes.
        If CInt(pnlAltitude.Text) > 5000 Then
            MsgBox("Must be at map zoom level 5 or lower to display orthos", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Try
            ' The image request is centred on the current view, and m_OrthoCoords and m_OrthoImage
            ' are passed for the image and its bounds. Any exception here or in the street step is
            ' reported as images unavailable, and the zoom and transparency below are then left
            ' unchanged.
            m_AppData.m_Lanletra.QuickMrSidZoom(State.Text, County.Text, m_QMAP.m_MapCoords.CenterY, m_QMAP.m_MapCoords.CenterX, _
               pnlAltitude.Text, Me.Map, m_QMAP.m_OrthoCoords, m_QMAP.m_OrthoImage)
            m_QMAP.m_VginOrtho = False
            If cbOrthoStreets.Checked Then
                GetOrthoStreets()
            Else
                ' Disposing the cached streets and setting them to Nothing lets a later tick of
                ' the checkbox fetch them again.
                If m_QMAP.m_OrthoStreets IsNot Nothing Then m_QMAP.m_OrthoStreets.Dispose()
                m_QMAP.m_OrthoStreets = Nothing
            End If
        Catch ex As Exception
            MsgBox("Map images are not available for this county!")
            Exit Sub
        End Try

        ' This records the altitude the image was fetched at.
        m_QMAP.m_OrthoZoom = CInt(pnlAltitude.Text)
        ' A slider at 0 is moved to 5 and shown as "0.5", so the image appears at half
        ' transparency.
        If tbImageTransparency.Value = 0 Then
            tbImageTransparency.Value = 5
            txtImageTransparency.Text = "0.5"
        End If

        Me.Map.Refresh()

    End Sub

    Private Sub cbOrthoStreets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbOrthoStreets.CheckedChanged
        ' Street data is fetched only when the box is checked and nothing is cached. Unchecking
        ' just redraws and keeps any cached streets.
        If cbOrthoStreets.Checked And m_QMAP.m_OrthoStreets Is Nothing Then GetOrthoStreets()
        Me.Map.Refresh()
    End Sub


#End Region

End Class
