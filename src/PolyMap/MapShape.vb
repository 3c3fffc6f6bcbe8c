' Models map geometry: a circle given by a center and a radius in miles, and a general shape made
' of one or more point lists (parts) that are read as open or closed according to ClosePoly. The
' circle can be turned into a polygon, and its bounding box comes from great-circle moves out from
' the center. MapShape derives everything else from Parts: bounds, total length, self-crossing and
' intersection tests, tolerance-based comparison, and a comma and colon text form. _Simplify keeps
' a subset of each part's points through recursive Douglas-Peucker marking, then compacts each
' part's point array in place. Both Extent methods can optionally convert their result to pixel
' coordinates through a MapCoordinates.
Namespace PolyMap
Public Class MapCircle
    Public Name As String
    Public Center As New MapPoint
    Public Radius As Double = 0

    ''' <summary>
    ''' Leaves Center as a default MapPoint and Radius at 0.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(CenterX As Double, CenterY As Double, RadiusInMiles As Double)
        Center = New MapPoint(CenterX, CenterY, "")
        Radius = RadiusInMiles
    End Sub
    Public Sub New(circleCenter As MapPoint, circleRadiusInMiles As Double)
        Center = circleCenter
        Radius = circleRadiusInMiles
    End Sub

    ''' <summary>
    ''' Passes Radius for both radius arguments of MapPoly.Circle and builds the outline from Sides
    ''' vertices.
    ''' </summary>
    Public Function ToPolygon(Optional Sides As Integer = 36) As MapPoly
        Dim poly As New MapPoly
        Return poly.Circle(Center, Radius, Radius, Sides)
    End Function
    ''' <summary>
    ''' Each edge is found by moving the center the radius distance along one axis and keeping only
    ''' that axis's coordinate.
    ''' </summary>
    Public Function Extent(Optional MapCoords As MapCoordinates = Nothing) As MapRect
        Dim b As New MapRect
        b.Top = Center.CoordsGreatCircleMoveNS(Radius).Y
        b.Bottom = Center.CoordsGreatCircleMoveNS(-Radius).Y
        b.Left = Center.CoordsGreatCircleMoveEW(-Radius).X
        b.Right = Center.CoordsGreatCircleMoveEW(Radius).X
        If Not MapCoords Is Nothing Then
            ' Each corner is read into a point before its two edges are overwritten with pixel
            ' values, so the conversion always starts from map coordinates.
            Dim p As New MapPoint(b.TopLeft, "")
            b.Top = p.ToPixPointF(MapCoords).Y
            b.Left = p.ToPixPointF(MapCoords).X
            p = New MapPoint(b.BottomRight, "")
            b.Bottom = p.ToPixPointF(MapCoords).Y
            b.Right = p.ToPixPointF(MapCoords).X
        End If
        Return b
    End Function
End Class

Public Class MapShape
    Public Name As String
    ''' <summary>
    ''' Decides whether the edge from the last point back to the first is included; every segment,
    ''' length and tolerance method below passes it on.
    ''' </summary>
    Protected ClosePoly As Boolean
    Public Parts As New MapParts
    Public Pen As Drawing.Pen
    Public HatchBrush As Drawing.Drawing2D.HatchBrush

    ''' <summary>
    ''' Returns True only when two segments from any parts cross at a point that is not an endpoint
    ''' of either segment, so neighbouring segments that share a vertex don't count. With no
    ''' segments at all it returns False.
    ''' </summary>
    Public Function Complex() As Boolean
        Dim Segs() As MapLineSegment
        For Each mp As MapPoints In Parts.Part
            Dim ls() As MapLineSegment = mp.ToLineSegments(ClosePoly)
            For Each mls As MapLineSegment In ls
                ' The array grows by one per segment, so building it costs time quadratic in the
                ' segment count.
                If Segs Is Nothing Then
                    ReDim Segs(0)
                Else
                    ReDim Preserve Segs(UBound(Segs) + 1)
                End If
                Dim nmls As MapLineSegment
                nmls = New MapLineSegment(mls.Point1, mls.Point2, "")
                Segs(UBound(Segs)) = nmls
            Next
        Next
        If Segs Is Nothing Then Return False
        ' Every unordered pair is tested exactly once, because i2 starts just after i1.
        For i1 As Integer = 0 To UBound(Segs) - 1
            For i2 As Integer = i1 + 1 To UBound(Segs)
                If Segs(i1).Intersects(Segs(i2)) Then
                    Dim ip As MapPoint = Segs(i1).IntersectsLineAt(Segs(i2))
                    If Not (ip.Equals(Segs(i1).Point1) Or ip.Equals(Segs(i1).Point2) Or ip.Equals(Segs(i2).Point1) Or ip.Equals(Segs(i2).Point2)) Then
                        Return True
                    End If
                End If
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Top keeps the largest Y and Bottom the smallest. With no points at all, b stays Nothing, and
    ''' that is what is returned when MapCoords is omitted.
    ''' </summary>
    Public Function Extent(Optional MapCoords As MapCoordinates = Nothing) As MapRect
        Dim b As MapRect
        For Each mp As MapPoints In Parts.Part
            For Each pt As MapPoint In mp.Points
                If b Is Nothing Then
                    ' Starts as a zero-size rectangle at the first point and widens as later
                    ' points fall outside it.
                    b = New MapRect(pt.Y, pt.Y, pt.X, pt.X, "")
                Else
                    If pt.X < b.Left Then b.Left = pt.X
                    If pt.X > b.Right Then b.Right = pt.X
                    If pt.Y > b.Top Then b.Top = pt.Y
                    If pt.Y < b.Bottom Then b.Bottom = pt.Y
                End If
            Next
        Next
        If Not MapCoords Is Nothing Then
            Dim p As New MapPoint(b.TopLeft, "")
            b.Top = p.ToPixPointF(MapCoords).Y
            b.Left = p.ToPixPointF(MapCoords).X
            p = New MapPoint(b.BottomRight, "")
            b.Bottom = p.ToPixPointF(MapCoords).Y
            b.Right = p.ToPixPointF(MapCoords).X
        End If
        Return b
    End Function
    ''' <summary>
    ''' Writes each part as x,y pairs in invariant culture and separates parts with colons; for
    ''' example, parts (1,2),(3,4) and (5,6) give "1,2,3,4:5,6".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim b As New Text.StringBuilder
        For Each mp As MapPoints In Parts.Part
            Dim pb As New Text.StringBuilder
            For Each p As MapPoint In mp.Points
                pb.Append("," & p.X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & p.Y.ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            ' Substring(1) drops the leading comma of this part, and the final Substring(1) drops
            ' the leading colon.
            b.Append(":" & pb.ToString.Substring(1))
        Next
        Return b.ToString.Substring(1)
    End Function
    ''' <summary>
    ''' Reverses ToString by replacing Parts entirely: colons split parts and commas split
    ''' alternating X and Y values, so "1,2,3,4:5,6" becomes two parts.
    ''' </summary>
    Public Sub FromString(s As String)
        Parts = New MapParts
        Dim sParts() As String = s.Split(":"c)
        For Each sPart As String In sParts
            Dim c As New MapPoints
            Dim sPts() As String = sPart.Split(","c)
            For i As Integer = 0 To UBound(sPts) Step 2
                Dim p As New MapPoint(Double.Parse(sPts(i), Globalization.CultureInfo.InvariantCulture), Double.Parse(sPts(i + 1), Globalization.CultureInfo.InvariantCulture), "")
                c.Add(p)
            Next
            Parts.Add(c)
        Next
    End Sub
    ''' <summary>
    ''' Tol is squared so that it can be compared with squared distances without square roots. For
    ''' example, for (0,0),(1,0.1),(2,0) with Tol 0.5, the middle point is 0.01 from the chord,
    ''' which is within 0.25, so only the two endpoints remain.
    ''' </summary>
    Protected Sub _Simplify(Tol As Double)
        Dim Tol2 As Double
        Tol2 = Tol ^ 2
        For Each Mps As MapPoints In Parts.Part
            If Mps.Count(False) >= 2 Then
                Dim N As Integer
                N = Mps.Count(False)
                Dim Marker(N) As Boolean
                For I As Integer = 0 To N - 1
                    Marker(I) = False
                Next
                ' The first and last points are always kept, and they anchor the first recursive
                ' call.
                Marker(0) = True
                Marker(N - 1) = True
                SimplifyFlt2D(Tol2, Mps, Marker, 0, N - 1)
                Dim K As Integer = 0
                For I As Integer = 0 To N - 1
                    If Marker(I) Then
                        K = K + 1
                    End If
                Next I
                Dim J As Integer = 0
                ' J never passes I, so copying kept points forward never overwrites a point that
                ' hasn't been read yet.
                For I As Integer = 0 To N - 1
                    If Marker(I) Then
                        Mps.Points(J) = Mps.Points(I)
                        J = J + 1
                    End If
                Next I
                ReDim Preserve Mps.Points(K - 1)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds the interior point between j and k that lies farthest, by squared distance, from
    ''' segment j to k. If that distance exceeds Tol2, the point is marked and each half is handled
    ''' the same way.
    ''' </summary>
    Private Sub SimplifyFlt2D(ByRef Tol2 As Double, ByRef Orig As MapPoints, ByRef Marker() As Boolean,
                          ByVal j As Integer, ByVal k As Integer)
        Dim Max2 As Double = 0
        Dim dotu As Double = 0
        Dim b As Double = 0
        Dim ratio As Double = 0
        Dim Max As Double = 0
        Dim Maxi As Integer = 0
        Dim P0 As New MapPoint
        Dim P1 As New MapPoint
        Dim AuxPt As New MapPoint
        Dim VecU As New MapPoint
        Dim VecBase As New MapPoint
        ' Adjacent indices have no interior points to test.
        If k <= j + 1 Then
            Return
        End If
        P0 = Orig.Points(j)
        P1 = Orig.Points(k)
        VecU = VecMinInt2D(P1, P0)
        dotu = DotProdInt2D(VecU, VecU)
        Max2 = 0
        Maxi = 0
        For I As Integer = j + 1 To k - 1
            VecBase = VecMinInt2D(Orig.Points(I), P0)
            b = DotProdInt2D(VecBase, VecU)
            ' b is the projection of the point onto the chord. When b is at or below 0, the
            ' nearest chord point is P0; when b is above dotu, it is P1. Otherwise it is the
            ' perpendicular foot at ratio b/dotu. For example, with P0 (0,0), P1 (4,0) and point
            ' (2,3), b is 8, dotu is 16, the foot is (2,0) and the squared distance is 9.
            If b <= 0 Then
                Max = DistSquaredInt2D(Orig.Points(I), P0)
            Else
                If b > dotu Then
                    Max = DistSquaredInt2D(Orig.Points(I), P1)
                Else
                    Try
                        ratio = b / dotu
                    Catch ex As Exception
                        ratio = 0
                    End Try
                    AuxPt.X = P0.X + ratio * VecU.X
                    AuxPt.Y = P0.Y + ratio * VecU.Y
                    Max = DistSquaredInt2D(Orig.Points(I), AuxPt)
                End If
            End If
            If Max > Max2 Then
                Maxi = I
                Max2 = Max
            End If
        Next I
        If Max2 > Tol2 Then
            Marker(Maxi) = True
            SimplifyFlt2D(Tol2, Orig, Marker, j, Maxi)
            SimplifyFlt2D(Tol2, Orig, Marker, Maxi, k)
        End If
    End Sub

    ''' <summary>
    ''' Subtracts componentwise, giving A minus B as a vector.
    ''' </summary>
    Private Function VecMinInt2D(ByVal A As MapPoint, ByVal B As MapPoint) As MapPoint
        VecMinInt2D = New MapPoint
        VecMinInt2D.X = A.X - B.X
        VecMinInt2D.Y = A.Y - B.Y
    End Function
    Private Function DotProdInt2D(ByVal A As MapPoint, ByVal B As MapPoint) As Double
        DotProdInt2D = A.X * B.X + A.Y * B.Y
    End Function
    Private Function DistSquaredInt2D(ByVal A As MapPoint, ByVal B As MapPoint) As Double
        DistSquaredInt2D = NormSquaredInt2D(VecMinInt2D(A, B))
    End Function
    Private Function NormSquaredInt2D(ByVal A As MapPoint) As Double
        NormSquaredInt2D = A.X * A.X + A.Y * A.Y
    End Function
    ''' <summary>
    ''' Adds up each part's length, including the closing edge when ClosePoly is set.
    ''' </summary>
    Public Function Length() As Double
        Dim TotalLen As Double = 0
        For Each MPts As MapPoints In Parts.Part
            TotalLen = TotalLen + MPts.Length(ClosePoly)
        Next
        Return TotalLen
    End Function
    Public Function LengthInMiles() As Double
        Dim TotalLen As Double = 0
        For Each MPts As MapPoints In Parts.Part
            TotalLen = TotalLen + MPts.LengthInMiles(ClosePoly)
        Next
        Return TotalLen
    End Function
    ''' <summary>
    ''' Flattens all parts into one list in order, so the boundaries between parts are lost.
    ''' </summary>
    Public Function ToMapPoints() As MapPoints
        Dim mpts As New MapPoints
        For Each partPts As MapPoints In Parts.Part
            For Each mp As MapPoint In partPts.Points
                mpts.Add(mp)
            Next
        Next
        Return mpts
    End Function
    ''' <summary>
    ''' Each part is replaced by the result of its Transform, not changed in place.
    ''' </summary>
    Public Sub TransformMe(T As Transforms)
        For I As Integer = 0 To UBound(Parts.Part)
            Parts.Part(I) = Parts.Part(I).Transform(T)
        Next
    End Sub
    ''' <summary>
    ''' Needs an exact zero distance to some segment; no tolerance is applied.
    ''' </summary>
    Public Function IntersectsAt(Point As MapPoint) As MapPoint
        For Each mls As MapLineSegment In Parts.ToLineSegments(ClosePoly)
            If Point.DistanceTo(mls) = 0.0 Then Return Point
        Next
        Return Nothing
    End Function
    Public Function IntersectsAt(Line As MapLineSegment) As MapPoints
        Dim mps As New MapPoints
        For Each mls As MapLineSegment In Parts.ToLineSegments(ClosePoly)
            Dim mp As MapPoint = mls.IntersectsLineAt(Line)
            If Not mp Is Nothing Then mps.Add(mp)
        Next
        Return mps
    End Function
    ''' <summary>
    ''' The other line's segments are always treated as open. Points are collected for each segment
    ''' pair without removing duplicates.
    ''' </summary>
    Public Function IntersectsAt(Line As MapLine) As MapPoints
        Dim mps As New MapPoints
        For Each mls As MapLineSegment In Parts.ToLineSegments(ClosePoly)
            For Each mlsL As MapLineSegment In Line.Parts.ToLineSegments(False)
                Dim mp As MapPoint = mls.IntersectsLineAt(mlsL)
                If Not mp Is Nothing Then mps.Add(mp)
            Next
        Next
        Return mps
    End Function
    Public Function IntersectsAt(Polygon As MapPoly) As MapPoints
        Dim mps As New MapPoints
        For Each mls As MapLineSegment In Parts.ToLineSegments(ClosePoly)
            ' The other polygon's own ClosePoly decides whether its closing edge takes part.
            For Each mlsL As MapLineSegment In Polygon.Parts.ToLineSegments(Polygon.ClosePoly)
                Dim mp As MapPoint = mls.IntersectsLineAt(mlsL)
                If Not mp Is Nothing Then mps.Add(mp)
            Next
        Next
        Return mps
    End Function
    Public Function PointWithinTOL(Point As MapPoint, Optional TOL As Double = 0, Optional InMiles As Boolean = False) As Boolean
        For Each mpts As MapPoints In Parts.Part
            For I As Integer = 0 To mpts.Points.Length - 1 - CType(IIf(ClosePoly, 0, 1), Integer)
                If InMiles Then
                    ' TOL is in miles when InMiles is set, and otherwise in coordinate units.
                    If Point.DistanceToInMiles(mpts.LineSegment(I)) <= TOL Then
                        Return True
                    End If
                Else
                    If Point.DistanceTo(mpts.LineSegment(I)) <= TOL Then
                        Return True
                    End If
                End If
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Checks vertices against edges in both directions, so extra vertices that lie on the other
    ''' shape's edges don't make the two shapes differ. Shapes that differ in ClosePoly never match.
    ''' </summary>
    Public Function Same(m As MapShape, Optional TOL As Double = 0, Optional InMiles As Boolean = False) As Boolean
        If ClosePoly <> m.ClosePoly Then Return False
        For Each mps As MapPoints In m.Parts.Part
            For Each mp As MapPoint In mps.Points
                If Not PointWithinTOL(mp, TOL, InMiles) Then Return False
            Next
        Next
        For Each mps As MapPoints In Parts.Part
            For Each mp As MapPoint In mps.Points
                If Not m.PointWithinTOL(mp, TOL, InMiles) Then Return False
            Next
        Next
        Return True
    End Function
End Class
End Namespace
