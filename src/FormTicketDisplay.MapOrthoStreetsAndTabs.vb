' Renders the street overlay for the ticket map and handles several map-tab controls.
' GetOrthoStreets fetches road shapes for the current m_QMAP.m_MapCoords through
' m_AppData.m_Lanletra and draws them as gray casings under colored fills on a magenta bitmap. It
' then places rotated street names and route shields, using one shared collision list so later
' items avoid earlier ones. Finally it makes the magenta pixels transparent and stores the bitmap
' in m_QMAP.m_OrthoStreets, which btnImageHide_Click disposes and clears. The other handlers
' update image-adjustment text, pick an initial zoom the first time the map tab opens, restore
' ticket search fields and rezoom the map.
Imports System
Imports System.Drawing.Bitmap
Imports System.Drawing.Color
Imports System.Drawing.Drawing2D
Imports System.Drawing.Graphics
Imports System.Drawing.Imaging
Imports System.Drawing.Point
Imports System.Drawing.Rectangle
Imports System.Drawing.Size


Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

#Region "Zoom grid AND area AND street buttons"

    ''' <summary>
    ''' Builds the overlay for the current map bounds and pnlAltitude. The steps run in a fixed
    ''' order: all casings, then all fills, then name labels, then shields. Labels and shields share
    ''' collisionList, so whatever is placed later must yield to what was placed earlier.
    ''' </summary>
    Private Sub GetOrthoStreets()

        Dim bmp As New System.Drawing.Bitmap(Map.Width, Map.Height, Imaging.PixelFormat.Format32bppRgb)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        Dim rect As Rectangle = New Rectangle(0, 0, Map.Width, Map.Height)
        gr.SetClip(rect, Drawing2D.CombineMode.Replace)
        ' Magenta is the background key: the pixel loop at the end turns exactly this color
        ' transparent, so roads must not be drawn in pure magenta.
        gr.FillRectangle(New SolidBrush(Color.Magenta), 0, 0, Map.Width, Map.Height)
        Dim cmd As String
        ' The reply is split on ";" and element 0 is skipped. Each later element is parsed as one
        ' road shape whose name joins the fields fullname, cfcc2 and isalt with ":".
        cmd = m_AppData.m_Lanletra.GetCommand("QMBulk;getshapes;" & State.Text & ";" & County.Text & ";roads;" & "fullname:cfcc2:isalt;;" & m_QMAP.m_MapCoords.Top & ";" & m_QMAP.m_MapCoords.Bottom & ";" & m_QMAP.m_MapCoords.Left & ";" & m_QMAP.m_MapCoords.Right & ";" & "False", True)
        Dim lines() As String = cmd.Split(";")
        Dim sl As New SortedList
        Dim i As Integer = 1 ' include in key to ensure unique
        Dim mapBounds As New TicketSearch.PolyMap.MapPoly(m_QMAP.m_MapCoords.ToPolygon) ' used to clip lines to map limits
        For n As Integer = 1 To lines.Length - 1
            Dim shapeLine As New TicketSearch.PolyMap.MapLine(lines(n))
            ' Normalizes the last name field to "1" or "0", so the sort key below can test
            ' EndsWith(":1") and the label pass can CInt it.
            shapeLine.Name = shapeLine.Name.Replace(":True", ":1").Replace(":False", ":0")
            ' Higher altitudes simplify with a coarser tolerance, and below 1500 the shape is kept
            ' as fetched. For example, altitude 3000 uses 0.0001.
            Dim vAltitude As Double = Val(pnlAltitude.Text)
            If (vAltitude >= 1500.0 And vAltitude <= 2499.0) Then
                shapeLine = shapeLine.Simplify(0.00005)
            ElseIf (vAltitude >= 2500.0 And vAltitude <= 4999.0) Then
                shapeLine = shapeLine.Simplify(0.0001)
            ElseIf (vAltitude >= 5000.0) Then
                shapeLine = shapeLine.Simplify(0.0002)
            End If
            If shapeLine.Intersects(mapBounds) Then
                ' The sort key is the length in feet, plus 1000000 when the last field is 1, plus
                ' i/100000 to separate equal lengths. A 2.5 mile road with field 0 and i=3 gets
                ' 13200.00003. With field 1 the same road sorts after every field-0 road, so it is
                ' drawn on top and labelled later.
                sl.Add(IIf(shapeLine.Name.EndsWith(":1"), 1000000, 0) + Int(shapeLine.LengthInMiles * 5280) + (i / 100000.0), shapeLine)
                i += 1
            End If
        Next

        Dim pn As New System.Drawing.Pen(Color.Red)
        Dim br As New System.Drawing.SolidBrush(Color.Red)

        pn = New System.Drawing.Pen(Color.Black, 1)
        br = New System.Drawing.SolidBrush(Color.Black)

        pn.EndCap = Drawing2D.LineCap.Round

        ' Unlike Val above, CInt throws here if pnlAltitude holds non-numeric text.
        Dim vCurrentAltitude As Integer = CInt(pnlAltitude.Text)

        Dim ln As TicketSearch.PolyMap.MapLine

        ' The first pass draws a gray casing for every part, and the second pass draws a colored
        ' stroke over all of them, so the fills of crossing roads join instead of being cut by
        ' casings. Casing widths by class are A1 9/7, A2 8/6, A3 6/4 and others 7/3 (below 1000 /
        ' at or above 1000).
        For Each ln In sl.Values
            For Each pts As PolyMap.MapPoints In ln.Parts.Part
                ' Index 1 of the name is the class code; a name with fewer than two fields throws
                ' here.
                Select Case (ln.Name.Split(":")(1))


                    Case "A1"
                        pn.Color = Color.Gray
                        If (vCurrentAltitude < 1000) Then
                            pn.Width = 9.0
                        Else
                            pn.Width = 7.0
                        End If
                        gr.DrawLines(pn, pts.ToPixPointF(m_QMAP.m_MapCoords))
                    Case "A2"
                        pn.Color = Color.Gray
                        If (vCurrentAltitude < 1000) Then
                            pn.Width = 8.0
                        Else
                            pn.Width = 6.0
                        End If
                        gr.DrawLines(pn, pts.ToPixPointF(m_QMAP.m_MapCoords))
                    Case "A3"
                        pn.Color = Color.Gray
                        If (vCurrentAltitude < 1000) Then
                            pn.Width = 6.0
                        Else
                            pn.Color = Color.Gray
                            pn.Width = 4.0
                        End If
                        gr.DrawLines(pn, pts.ToPixPointF(m_QMAP.m_MapCoords))
                    Case Else
                        pn.Color = Color.Gray
                        If (vCurrentAltitude < 1000) Then
                            pn.Width = 7.0
                        Else
                            pn.Width = 3.0
                        End If
                        gr.DrawLines(pn, pts.ToPixPointF(m_QMAP.m_MapCoords))
                End Select
            Next
        Next 'first pass
        ' Each fill is 2 px narrower than its casing in the same altitude band, which leaves a 1
        ' px gray edge on each side.
        For Each ln In sl.Values 'second pass
            For Each pts As PolyMap.MapPoints In ln.Parts.Part
                Select Case (ln.Name.Split(":")(1))
                    Case "A1"
                        If vCurrentAltitude < 1000 Then
                            pn.Color = Color.FromArgb(255, 247, 150, 90)
                            pn.Width = 7.0
                        Else
                            pn.Color = Color.FromArgb(255, 247, 150, 90)
                            pn.Width = 5.0
                        End If
                        gr.DrawLines(pn, pts.ToPixPointF(m_QMAP.m_MapCoords))
                    Case "A2"
                        If vCurrentAltitude < 1000 Then
                            pn.Color = Color.FromArgb(255, 255, 211, 140)
                            pn.Width = 6.0
                        Else
                            pn.Color = Color.FromArgb(255, 255, 211, 140)
                            pn.Width = 4.0
                        End If
                        gr.DrawLines(pn, pts.ToPixPointF(m_QMAP.m_MapCoords))
                    Case "A3"
                        If vCurrentAltitude < 1000 Then
                            pn.Color = Color.FromArgb(255, 255, 255, 206)
                            pn.Width = 4.0
                        Else
                            pn.Color = Color.FromArgb(255, 255, 255, 206)
                            pn.Width = 2.0
                        End If
                        gr.DrawLines(pn, pts.ToPixPointF(m_QMAP.m_MapCoords))
                    Case Else
                        If vCurrentAltitude < 1000 Then
                            pn.Color = Color.White
                            pn.Width = 5.0
                        Else
                            pn.Color = Color.White
                            pn.Width = 1.0
                        End If
                        gr.DrawLines(pn, pts.ToPixPointF(m_QMAP.m_MapCoords))
                End Select
            Next
        Next

        ' Holds a collider (name and bounds) for every label and shield drawn. A new item is
        ' rejected when it overlaps any entry, or when it comes too near an entry with the same
        ' name.
        Dim collisionList As New ArrayList

        br = New System.Drawing.SolidBrush(Color.Black)
        For Each ln In sl.Values

            Dim v As String() = ln.Name.Split(":")
            Dim streetName As String = v(0).Trim
            Dim streetType As String = v(1).Trim
            Dim streetDir As Integer = CInt(v(2).Trim)

            ' Above 3000, class codes ending in "4" get no label; above 10000, no road does.
            If vCurrentAltitude > 3000 And streetType.EndsWith("4") = True Then streetName = ""

            If vCurrentAltitude > 10000 Then streetName = ""

            If streetName.Length > 0 Then

                Dim segments() As PolyMap.MapLineSegment
                ' At 1500 and above, the already simplified line is reused. Below that, the line
                ' is simplified with 0.00005 here for labelling only.
                If vCurrentAltitude >= 1500 Then
                    segments = ln.ToMapPoints.ToLineSegments(False)
                Else
                    segments = ln.Simplify(0.00005).ToMapPoints.ToLineSegments(False)
                End If
                Dim sl2 As New SortedList
                Dim segIndex As Integer = 1 ' include in key to ensure unique
                For Each bs As TicketSearch.PolyMap.MapLineSegment In segments
                    ' Keys fall as length rises, so the longest segment is tried first. For
                    ' example, a 528-foot segment with segIndex 2 gets 999472.00002.
                    sl2.Add(1000000 - Int(bs.LengthInMiles * 5280) + (segIndex / 100000.0), bs)
                    segIndex += 1
                Next
                For Each bs2 As TicketSearch.PolyMap.MapLineSegment In sl2.Values
                    ' _firstHit is declared before LookForSpace, so jumping back keeps it True,
                    ' and the shortened-name retry happens at most once per segment.
                    Dim _firstHit As Boolean = False
LookForSpace:
                    Dim a1, a2, temp As PointF
                    a1 = bs2.Point1.ToPixPointF(m_QMAP.m_MapCoords)
                    a2 = bs2.Point2.ToPixPointF(m_QMAP.m_MapCoords)
                    ' Swapping so that a1 is leftmost keeps dx >= 0. Atan2 then gives an angle
                    ' between -90 and 90 degrees, so text is never upside down.
                    If a1.X > a2.X Then
                        temp = a1 : a1 = a2 : a2 = temp
                    End If
                    Dim m As Drawing2D.Matrix = New System.Drawing.Drawing2D.Matrix
                    Dim fRotateAngle As Single = Math.Atan2(a2.Y - a1.Y, a2.X - a1.X) * 180 / Math.PI
                    Dim fSegmentRadix As Single
                    Dim vFontSize As Integer = 0
                    Dim vFontStyle As Drawing.FontStyle
                    ' Font size and style follow the digit after the class letter: 1 gives 18
                    ' bold, 2 gives 16 bold, 3 gives 14 bold, and anything else 14 regular.
                    Select Case streetType.Substring(1)
                        Case "1"
                            vFontSize = 18
                            vFontStyle = System.Drawing.FontStyle.Bold
                        Case "2"
                            vFontSize = 16
                            vFontStyle = System.Drawing.FontStyle.Bold
                        Case "3"
                            vFontSize = 14
                            vFontStyle = System.Drawing.FontStyle.Bold
                        Case "4"
                            vFontSize = 14
                            vFontStyle = System.Drawing.FontStyle.Regular
                        Case Else
                            vFontSize = 14
                            vFontStyle = System.Drawing.FontStyle.Regular
                    End Select
                    Dim vFont As New Font("Arial", vFontSize, vFontStyle)
                    Dim TextBlockSize As New System.Drawing.SizeF(0, 0)
                    Dim MaximumWidth As New SizeF(200, 100)
                    Dim measureFormat As New StringFormat
                    Dim charactersFitted As Integer
                    Dim linesFilled As Integer
                    TextBlockSize = gr.MeasureString(streetName, vFont, MaximumWidth, measureFormat, charactersFitted, linesFilled)
                    fSegmentRadix = Math.Sqrt(Math.Pow(a2.X - a1.X, 2) + Math.Pow(a2.Y - a1.Y, 2))
                    ' Distance from a1 at which text of this width must start to be centered on
                    ' the segment. For a 300 px segment and 100 px text it is 100. Text longer
                    ' than the segment gives a negative value, so the text starts before a1.
                    Dim fStartRadix As Single = (fSegmentRadix / 2) - (TextBlockSize.Width / 2)

                    Dim result As New PointF(a1.X, a1.Y)
                    ' get start point at dx and dy multiples
                    Dim t As PointF = result
                    ' Moves t along the unit direction by fStartRadix pixels. A zero-length
                    ' segment makes fSegmentRadix 0 and gives non-finite coordinates.
                    t.X += (((a2.X - a1.X) / fSegmentRadix) * fStartRadix)
                    t.Y += (((a2.Y - a1.Y) / fSegmentRadix) * fStartRadix)
                    ' Before rotating about t, the label is pushed off the line by half its height
                    ' plus 5 px. Near-horizontal segments push it upward, and steeper ones push it
                    ' sideways in x.
                    If fRotateAngle > -45 And fRotateAngle < 45 Then
                        t.Y = t.Y - (TextBlockSize.Height / 2) - 5
                    ElseIf fRotateAngle >= 45 Then
                        t.X = t.X + (TextBlockSize.Height / 2) + 5
                    ElseIf fRotateAngle <= -45 Then
                        t.X = t.X - (TextBlockSize.Height / 2) - 5
                    End If
                    ' rotate around start point
                    m.RotateAt(fRotateAngle, t, Drawing2D.MatrixOrder.Append)
                    Dim gp As New System.Drawing.Drawing2D.GraphicsPath(Drawing2D.FillMode.Alternate)
                    ' gp holds the text in map pixels. After the transform, its bounds serve both
                    ' the visibility test and the collision rectangle.
                    gp.AddString(streetName, New FontFamily("Arial"), vFontStyle, vFontSize, t, StringFormat.GenericTypographic)
                    gp.Transform(m)
                    Dim bothPass1 As Boolean = True
                    Dim stagger As Boolean = False
                    Dim bothPass5 As Boolean = True
                    ' A label with less than half its height or width inside the map is neither
                    ' drawn nor retried with a shorter name.
                    Dim visibleRect As RectangleF = RectangleF.Intersect(New RectangleF(0, 0, Map.Width, Map.Height), gp.GetBounds)
                    If visibleRect.Height < (gp.GetBounds.Height / 2) Or
                        visibleRect.Width < (gp.GetBounds.Width / 2) Then
                        bothPass1 = False
                        bothPass5 = False
                    Else
                        ' exclusion1 is shrunk by 2 px, so labels may touch slightly. exclusion2
                        ' grows by a quarter of the map on each side (200 and 150 px on an 800x600
                        ' map) to keep repeats of one name apart.
                        Dim exclusion1 As RectangleF = gp.GetBounds
                        Dim exclusion2 As RectangleF = gp.GetBounds
                        exclusion1.Inflate(-2, -2)
                        exclusion2.Inflate(Map.Width / 4, Map.Height / 4)
                        For Each L As collider In collisionList
                            If exclusion1.IntersectsWith(L.rect) Then
                                bothPass1 = False : GoTo nexts
                            ElseIf streetName = L.name Then
                                If exclusion2.IntersectsWith(L.rect) Then
                                    ' Besides failing the label, stagger blocks the shortened-name
                                    ' retry below.
                                    bothPass1 = False : stagger = True : GoTo nexts
                                End If
                            End If
                        Next
                    End If
nexts:
                    ' A placed label is drawn as a 2 px white halo under a black fill. GoTo
                    ' ContinueA then skips the remaining segments, so each road line gets at most
                    ' one label.
                    If bothPass1 Then
                        gr.DrawPath(New System.Drawing.Pen(Color.White, 2), gp)
                        gr.FillPath(br, gp)
                        Dim L2 As New collider()
                        L2.name = streetName
                        L2.rect = gp.GetBounds
                        collisionList.Add(L2)
                        GoTo ContinueA
                    End If

                    ' Runs when the first try on this segment fails at altitude 1500 or more, with
                    ' the last name field 0, the label at least half visible and no same-name
                    ' conflict. The name is then replaced by its Proper root and the same segment
                    ' is tried again. The shortened name stays for the later segments of this
                    ' line.
                    If (_firstHit = False AndAlso vCurrentAltitude >= 1500 And streetDir = 0) And bothPass5 And stagger = False Then
                        streetName = Proper(HelperFunc.StreetRoot(streetName))
                        _firstHit = True
                        GoTo LookForSpace
                    End If

                Next
            End If
ContinueA:
        Next 'first pass
        ' Shield pass: only A1, A2 and A3 lines can get one, and it runs after all labels so
        ' shields avoid them.
        For Each ln In sl.Values
            Dim streetType As String = ln.Name.Split(":")(1).Trim
            If (streetType = "A1") Or (streetType = "A2") Or (streetType = "A3") Then
                Dim cs As String = ln.Name.Split(":")(0).Trim
                Dim streetText As String = cs
                Dim hitCharacter As Boolean = False
                cs = ""
                ' Collects a route number: a digit starts it, then digits, the listed letters or
                ' "-" continue it. Any other character after that stops the scan and clears
                ' hitCharacter, so a shield appears only when the number ends the name and has at
                ' most 4 characters. "State Hwy 17A" gives "17A", while "Route 9 North" gives
                ' none.
                For Each c As Char In streetText
                    If IsNumeric(c) OrElse (hitCharacter And "ABCDEFGHIJKLMNSTVWXY-".IndexOf(c) > -1) Then
                        cs = cs & c
                        hitCharacter = True
                    ElseIf hitCharacter Then
                        hitCharacter = False : Exit For
                    End If
                Next
                If hitCharacter And cs.Length <= 4 Then
                    Dim textColor As Color
                    Dim textSize As Integer
                    Dim b As System.Drawing.Icon
                    ' The icon is loaded from embedded resources located by this type. A1 shields
                    ' get white text and the other classes black.
                    If streetType = "A1" Then
                        textColor = Color.White
                        textSize = 10
                        b = New System.Drawing.Icon(Me.GetType(), "icoMapInterstate.ico")
                    ElseIf streetType = "A2" Then
                        textColor = Color.Black
                        textSize = 10
                        b = New System.Drawing.Icon(Me.GetType(), "icoMapStateHighway.ico")
                    Else
                        textColor = Color.Black
                        textSize = 10
                        b = New System.Drawing.Icon(Me.GetType(), "icoMapCountyRoad.ico")
                    End If
                    Dim segments() As PolyMap.MapLineSegment
                    If vCurrentAltitude >= 1500 Then
                        segments = ln.ToMapPoints.ToLineSegments(False)
                    Else
                        segments = ln.Simplify(0.00005).ToMapPoints.ToLineSegments(False)
                    End If
                    ' Segments are tried in order. Within each one, the midpoint is tried first,
                    ' then Point1, then Point2, counted by hitCount. The first free spot ends this
                    ' line via GoTo ContinueB.
                    For Each ln2 As TicketSearch.PolyMap.MapLineSegment In segments
                        Dim hitCount As Integer = 0
                        Dim pt As PointF = ln2.MidPoint.ToPixPointF(m_QMAP.m_MapCoords)
LookForIconSpace:       ' near origin move too ...
                        ' Centers the icon rectangle on the candidate point.
                        pt.X -= (b.Width / 2) : pt.Y -= (b.Height / 2)
                        Dim r As RectangleF = New RectangleF(pt.X, pt.Y, b.Width, b.Height)
                        Dim rWide As RectangleF = New RectangleF(pt.X, pt.Y, b.Width, b.Height)
                        ' r, grown by 5 px, must touch the map and clear every collider. rWide,
                        ' grown by a quarter of the map, must clear colliders named like this
                        ' route text, and street labels are checked in the same way.
                        r.Inflate(5, 5)
                        rWide.Inflate(Map.Width / 4, Map.Height / 4)
                        Dim testResult As Boolean = True
                        If r.IntersectsWith(New RectangleF(0, 0, Map.Width, Map.Height)) = False Then
                            testResult = False
                        Else
                            For Each L As collider In collisionList
                                If L.rect.IntersectsWith(r) Then
                                    testResult = False : GoTo exit4
                                End If
                                If cs = L.name Then
                                    If rWide.IntersectsWith(L.rect) Then
                                        testResult = False : GoTo exit4
                                    End If
                                End If
                            Next
                        End If
exit4:
                        If testResult Then
                            Dim L2 As New collider()
                            L2.name = cs
                            L2.rect = r
                            collisionList.Add(L2)
                            gr.DrawIcon(b, pt.X, pt.Y)
                            Dim gp As New System.Drawing.Drawing2D.GraphicsPath

                            ' The path only measures the text width at textSize-2 (style 1 is
                            ' bold). The number is drawn starting one measured width left of the
                            ' icon's horizontal center and a quarter of the icon's height down.
                            gp.AddString(cs, New FontFamily("Arial"), 1, textSize - 2, pt, StringFormat.GenericTypographic)
                            gr.DrawString(cs, New System.Drawing.Font("Arial", textSize, FontStyle.Bold), New SolidBrush(textColor), pt.X + (b.Width / 2) - gp.GetBounds.Width, pt.Y + +(b.Height / 4))

                            gp.Dispose()
                            GoTo ContinueB
                        Else
                            ' After Point2 fails, hitCount is 3, no case matches and the loop
                            ' moves to the next segment.
                            hitCount += 1
                            Select Case hitCount
                                Case 1 : pt = ln2.Point1.ToPixPointF(m_QMAP.m_MapCoords)
                                    GoTo LookForIconSpace
                                Case 2 : pt = ln2.Point2.ToPixPointF(m_QMAP.m_MapCoords)
                                    GoTo LookForIconSpace
                            End Select
                        End If

                    Next
                End If
            End If
ContinueB:
        Next

        ' set to my copy, not the database reader's application copy for the first time
        m_QMAP.m_OrthoStreets = bmp

        ' New Bitmap(image) makes a 32bpp ARGB copy, so the alpha bytes written below take effect,
        ' which they cannot in the Format32bppRgb source.
        Dim bmap As Bitmap = New Bitmap(m_QMAP.m_OrthoStreets)
        Dim r2 As System.Drawing.Rectangle
        Dim bmdata As BitmapData
        ' Get the address of the first line.
        Dim ptrt As IntPtr
        Dim bmlen As Integer
        Dim bmbytes() As Byte
        ' Setup lock
        r2 = New Rectangle(0, 0, bmap.Width, bmap.Height)
        bmdata = bmap.LockBits(r2, ImageLockMode.ReadWrite, bmap.PixelFormat)
        ptrt = bmdata.Scan0
        ' Get bytes
        bmlen = bmap.Width * bmap.Height * 4
        ReDim bmbytes(bmlen - 1)
        Runtime.InteropServices.Marshal.Copy(ptrt, bmbytes, 0, bmlen)
        ' For alpha value recalc alpha for each pixel
        For idx As Integer = 0 To bmbytes.Length - 1 Step 4
            If bmbytes(idx) = 255 And bmbytes(idx + 1) = 0 And bmbytes(idx + 2) = 255 Then
                bmbytes(idx + 3) = 0 ' (blue, green, red, alpha)
            End If
        Next
        ' copy params bmbytes, destination ptrt, now set backcolor to transparent
        Runtime.InteropServices.Marshal.Copy(bmbytes, 0, ptrt, bmlen)
        bmap.UnlockBits(bmdata)
        m_QMAP.m_OrthoStreets = bmap

    End Sub

    ''' <summary>
    ''' Disposes both overlay images before clearing them, and turns m_VginOrtho off before
    ''' repainting.
    ''' </summary>
    Private Sub btnImageHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImageHide.Click
        If Not m_QMAP.m_OrthoImage Is Nothing Then m_QMAP.m_OrthoImage.Dispose()
        m_QMAP.m_OrthoImage = Nothing
        If Not m_QMAP.m_OrthoStreets Is Nothing Then m_QMAP.m_OrthoStreets.Dispose()
        m_QMAP.m_OrthoStreets = Nothing
        m_QMAP.m_VginOrtho = False
        Map.Refresh()
    End Sub

    ''' <summary>
    ''' One handler serves all five trackbars. Each text box shows its trackbar value divided by 10
    ''' to one decimal (15 becomes "1.5"), and then the map is repainted.
    ''' </summary>
    Private Sub tbImage_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbImageRed.Scroll, tbImageGreen.Scroll, tbImageBlue.Scroll, tbImageGamma.Scroll, tbImageTransparency.Scroll
        txtImageTransparency.Text = Format(tbImageTransparency.Value / 10, "0.0")
        txtImageRed.Text = Format(tbImageRed.Value / 10, "0.0")
        txtImageGreen.Text = Format(tbImageGreen.Value / 10, "0.0")
        txtImageBlue.Text = Format(tbImageBlue.Value / 10, "0.0")
        txtImageGamma.Text = Format(tbImageGamma.Value / 10, "0.0")
        Map.Refresh()
    End Sub

    ''' <summary>
    ''' Requests grid shapes with a non-empty name that intersect poly. The reply must start with
    ''' "OK" and have a non-blank second element; otherwise a message box is shown and the empty
    ''' collection is returned. Shapes are keyed by Name, so two grids with the same name make
    ''' Collection.Add throw.
    ''' </summary>
    Public Function GetGridsForPoly(ByVal state As String, ByVal county As String, ByVal poly As PolyMap.MapPoly) As Collection
        Dim cmd As String = m_AppData.m_Lanletra.GetCommand("QMBulk;intersectshapes;" & state & ";" & county & ";grids;name;name<>'';" & poly.ToString & ";0;False", True)
        Dim c As Collection = New Collection
        Dim a() As String = cmd.Split(";")
        If a.Length > 1 AndAlso a(0) = "OK" AndAlso a(1).Trim.Length > 0 Then
        Else
            MsgBox("No grids(s) found that intersect the polygon!")
            Return c
        End If
        For n As Integer = 1 To a.Length - 1
            Dim shape As New PolyMap.MapPoly(a(n))
            shape.Pen = New Pen(Color.Orange, 3.0)
            shape.HatchBrush = New Drawing2D.HatchBrush(HatchStyle.Percent20, Color.Orange, Color.Transparent)
            c.Add(shape, shape.Name)
        Next
        Return c
    End Function

    ''' <summary>
    ''' On the map tab, Alt plus a digit selects that index in TabControl1 (Alt+2 selects index 2),
    ''' and Handled is set so the key is not processed further.
    ''' </summary>
    Private Sub FormTicketDisplay_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If Me.TabControlTicket.SelectedTab Is Me.TabPage_Map Then
            If e.Alt AndAlso e.KeyValue >= Asc("0") AndAlso e.KeyValue <= Asc("9") Then
                Me.TabControl1.SelectedIndex = e.KeyValue - Asc("0")
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' m_bMapTabHit makes the auto-zoom run only the first time the map tab is shown. It tries
    ''' grids first, then area, and falls back to a street search if both return False.
    ''' </summary>
    Private Sub TabControlTicket_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlTicket.SelectedIndexChanged
        If TabControlTicket.SelectedTab Is TabPage_Map AndAlso m_bMapTabHit = False Then
            m_bMapTabHit = True
            If ZOOM_GRIDS() = False Then
                If ZOOM_AREA() = False Then
                    btnFindStreet_Click(Nothing, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refills the search fields from m_TicketData, overwriting any edits.
    ''' </summary>
    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        State.Text = m_TicketData.GetTicketState()
        County.Text = m_TicketData.GetTicketCounty(True)
        Place.Text = m_TicketData.GetTicketPlace()
        Address.Text = m_TicketData.GetTicketAddressRange()
        Street.Text = m_TicketData.GetTicketStreet()
        Cross.Text = m_TicketData.GetTicketCross1()
    End Sub

    ''' <summary>
    ''' Rezooms about the current center at the altitude text. The refresh button stays hidden after
    ''' this; nothing in this method shows it again.
    ''' </summary>
    Private Sub btnRefreshMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshMap.Click
        btnRefreshMap.Visible = False
        Dim oldCursor As Cursor = Me.Cursor
        Me.Cursor = Cursors.WaitCursor
        m_AppData.m_Lanletra.QuickMapZoom(State.Text, County.Text, m_QMAP.m_MapCoords.CenterY, m_QMAP.m_MapCoords.CenterX, pnlAltitude.Text, Map, m_QMAP.m_MapCoords)
        Me.Cursor = oldCursor
    End Sub

#End Region

End Class
