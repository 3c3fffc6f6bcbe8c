' Holds one vertex list, used as a polyline or a polygon, together with a display name, pen and
' hatch brush. Edges come from LineSegment, which wraps the last vertex back to the first, and
' Count(True), which ignores a final vertex that repeats the first. Point tests, orientation,
' convex hull, concavity, length and the polygon containment checks are all built on these edge
' lists. Most methods read Points directly, so Points must hold at least one vertex before they
' are called.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D

Namespace PolyMap
Public Class MapPoints
    Public Name As String
    Public Pen As Pen
    Public HatchBrush As HatchBrush

    Public Points() As MapPoint

    '****************Adding and Removing****************************
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Only the vertex array is rebuilt; Name becomes Named, which defaults to empty, and Pen and
    ''' HatchBrush stay unset on the copy.
    ''' </summary>
    Public Sub New(ByVal Pts As MapPoints, Optional ByVal Named As String = "")
        ReDim Points(Pts.Count() - 1)
        For i As Integer = 0 To Pts.Count() - 1
            Points(i) = Pts.Points(i)
        Next i
        Name = Named
    End Sub
    Public Sub Add(ByVal Point As MapPoint)
        If Points Is Nothing Then
            ReDim Points(0)
        Else
            ReDim Preserve Points(UBound(Points) + 1)
        End If
        Points(UBound(Points)) = Point
    End Sub
    ''' <summary>
    ''' With Close set, a polygon stored as A,B,C,A has UBound 3 and counts as 3; without Close it
    ''' counts as 4. Points must not be Nothing.
    ''' </summary>
    Public Function Count(Optional ByVal Close As Boolean = False) As Integer
        If Close AndAlso Points(0).Equals(Points(UBound(Points))) Then
            Count = UBound(Points)
        Else
            Count = UBound(Points) + 1
        End If
    End Function
    Public Sub Clear()
        Erase Points
    End Sub

    '****************Convert To Line Segment******************
    Public Function LineSegment(ByVal Index As Integer) As MapLineSegment
        If Index >= 0 And Index < UBound(Points) Then
            LineSegment = New MapLineSegment(Points(Index), Points(Index + 1))
        ElseIf Index = UBound(Points) Then
            LineSegment = New MapLineSegment(Points(Index), Points(0))
        Else
            LineSegment = Nothing
        End If
    End Function
    Public Function ToLineSegments(Optional ByVal Close As Boolean = False) As MapLineSegment()
        Dim I As Integer
        ' The upper bound is Count(Close) minus 1 when closed or minus 2 when open. Open A,B,C,D
        ' has count 4 and bound 2, giving AB, BC, CD. Closed A,B,C has count 3 and bound 2, giving
        ' AB, BC, then index 2 wraps to give CA. Closed A,B,C,A has count 3 and bound 2, giving
        ' AB, BC, CA, so no zero-length A to A edge is made.
        Dim ArResults(Count(Close) - CInt(IIf(Close, 1, 2))) As MapLineSegment
        For I = 0 To Count(Close) - CInt(IIf(Close, 1, 2))
            Dim ls As MapLineSegment = New MapLineSegment(LineSegment(I))
            ArResults(I) = ls
        Next I
        Return ArResults
    End Function

    '****************Convert To PointF Structure****************
    Public Function ToPointF() As System.Drawing.PointF()
        Dim I As Integer
        ' The array is sized by UBound, so a repeated closing vertex is kept and the output order
        ' matches Points.
        Dim ArResults(UBound(Points)) As System.Drawing.PointF
        I = 0
        Dim p As MapPoint
        Dim pf As System.Drawing.PointF
        For Each p In Points
            pf = New System.Drawing.PointF
            pf = p.ToPointF
            ArResults(I) = pf
            I += 1
        Next
        Return ArResults
    End Function
    ''' <summary>
    ''' Works like ToPointF, but each vertex is converted through MapPoint.ToPixPointF with the
    ''' given MapCoord.
    ''' </summary>
    Public Function ToPixPointF(ByVal MapCoord As MapCoordinates) As System.Drawing.PointF()
        Dim I As Integer
        Dim ArResults(UBound(Points)) As System.Drawing.PointF
        I = 0
        Dim p As MapPoint
        Dim pf As System.Drawing.PointF
        For Each p In Points
            pf = New System.Drawing.PointF
            pf = p.ToPixPointF(MapCoord)
            ArResults(I) = pf
            I += 1
        Next
        Return ArResults
    End Function

    '*****************PointInside Poly*************************
    Public Function IsPointIn(ByVal Point As MapPoint) As Boolean
        'IsPointIn determines whether a point is inside a
        'polygon defined by a set of points.
        Dim Point1, PointCounter As Integer
        Dim Inside As Boolean = False
        ' Point1 trails PointCounter by one vertex. Starting it at the last distinct vertex makes
        ' the first edge tested the closing edge into vertex 0.
        Point1 = Count(True) - 1
        For PointCounter = 0 To Count(True) - 1
            ' Even-odd ray test. An edge counts when it straddles the point's Y, with the lower
            ' end inclusive and the upper end exclusive so a shared vertex is counted once, and
            ' when its crossing X lies to the right of the point. For the square
            ' (0,0),(2,0),(2,2),(0,2) and the point (1,1), only the edge (2,0) to (2,2) crosses at
            ' X 2, which is greater than 1, so the result is one toggle and True.
            If (((Points(PointCounter).Y <= Point.Y) And (Point.Y < Points(Point1).Y)) Or ((Points(Point1).Y <= Point.Y) And (Point.Y < Points(PointCounter).Y))) And (Point.X < (Points(Point1).X - Points(PointCounter).X) * (Point.Y - Points(PointCounter).Y) / (Points(Point1).Y - Points(PointCounter).Y) + Points(PointCounter).X) Then
                Inside = Not Inside
            End If
            Point1 = PointCounter
        Next PointCounter
        Return Inside
    End Function

    '****************ClockwiseNess*****************************
    Public Function ClockWiseness0() As Boolean
        Dim Area As Double = 0.0
        For i As Integer = 0 To UBound(Points)
            Dim ls As MapLineSegment = LineSegment(i)
            Area += (ls.Point2.X - ls.Point1.X) * (ls.Point2.Y + ls.Point1.Y)
        Next
        Return Area > 0.0
    End Function
    Public Function clockwiseness() As Boolean
        Dim ymin As Integer = 0 ' index of lowest rightmost vertex
        For ii As Integer = 1 To UBound(Points)
            If Points(ii).Y < Points(ymin).Y OrElse _
               (Points(ii).Y = Points(ymin).Y And _
                Points(ii).X > Points(ymin).X) Then
                ymin = ii
            End If
        Next
        ' The orientation is read from the two neighbours of the extreme vertex. The result is
        ' True when RadialCompare around that vertex ranks the previous neighbour before the next
        ' one. Mod wraps the next neighbour to 0 when ymin is the last index, and ymin 0 uses the
        ' last vertex as its previous neighbour. At least two points are needed.
        Dim radcomp As RadialCompare = New RadialCompare(Points(ymin))
        If ymin = 0 Then
            Return radcomp.Compare(Points(UBound(Points)), Points(1)) < 0
        Else
            Return radcomp.Compare(Points(ymin - 1), Points(((ymin + 1) Mod (UBound(Points) + 1)))) < 0
        End If
    End Function

    '****************Offset Poly By a Fixed Amount ******************
    Public Function Offset(ByVal XOffSet As Double, ByVal YOffSet As Double) As MapPoints
        Dim pts As New MapPoints
        Dim p As MapPoint
        For Each p In Points
            pts.Add(p.Offset(XOffSet, YOffSet))
        Next
        Return pts
    End Function

    '****************Creates a Convex Hull Polygon from a Poly************
    Public Function ConvexHull() As MapPoly
        'Returns the convex hull of a polygon.
        Dim mp As MapPoint
        Dim cpoly As MapPoly
        Dim cparts As New MapParts
        ' The hull is worked out in the array of this new copy, so the order of Me.Points is left
        ' unchanged by the sorting and compaction below.
        Dim cpoints As New MapPoints
        Dim p As MapPoint
        For Each p In Points
            mp = New MapPoint(p.X, p.Y)
            cpoints.Add(p)
        Next
        cparts.Add(cpoints)
        cpoly = New MapPoly(cparts)
        ' With fewer than two vertices the unchanged copy is returned as the hull.
        If UBound(Points) < 1 Then
            Return cpoly
        End If
        Dim i As Integer = 0
        Dim j As Integer = 0
        'first, find the lowest rightmost vertex
        For i = 1 To cpoly.Parts.Part(0).Count() - 1
            If cpoly.Parts.Part(0).Points(i).Y < cpoly.Parts.Part(0).Points(j).Y OrElse (cpoly.Parts.Part(0).Points(i).Y = cpoly.Parts.Part(0).Points(j).Y AndAlso cpoly.Parts.Part(0).Points(i).X > cpoly.Parts.Part(0).Points(j).X) Then
                j = i
            End If
        Next
        'now swap this to the beginning of the array
        If j > 0 Then
            p = cpoly.Parts.Part(0).Points(j)
            cpoly.Parts.Part(0).Points(j) = cpoly.Parts.Part(0).Points(0)
            cpoly.Parts.Part(0).Points(0) = p
        End If
        'now do a radial sort around p0 (basically a polar coordinate sort)
        Dim radcomp As New RadialCompare(cpoly.Parts.Part(0).Points(0))
        ' Array.Sort(array, index, length, comparer) starts at index 1 and sorts UBound elements,
        ' which is every vertex after the pivot. With 5 vertices, indices 1 to 4 are sorted.
        Array.Sort(cpoly.Parts.Part(0).Points, 1, UBound(cpoly.Parts.Part(0).Points), radcomp)
        'now if any consecutive points on the spoke around p0 line up, then we keep
        'only the farthermost one from p0.
        'To do this, we compact the array so that points on the same spoke as an
        'earlier one overwrite it only when they are farther from p0.
        i = 1
        ' Skips sorted entries equal to the pivot. If every entry equals it, the array is cut down
        ' to the pivot alone and returned.
        Do While cpoly.Parts.Part(0).Points(0).Equals(cpoly.Parts.Part(0).Points(i))
            i = i + 1
            If i = UBound(cpoly.Parts.Part(0).Points) + 1 Then
                ReDim Preserve cpoly.Parts.Part(0).Points(0)
                Return cpoly
            End If
        Loop
        If i <> 1 Then
            cpoly.Parts.Part(0).Points(1) = cpoly.Parts.Part(0).Points(i)
        End If
        ' j marks the last kept slot. When Compare returns 0 for two points, the one farther from
        ' the pivot by DistanceTo stays in slot j; otherwise the point goes into the next slot.
        ' For example, around (0,0), (2,2) replaces (1,1) when Compare ties them.
        j = 1
        For i = i + 1 To cpoly.Parts.Part(0).Count() - 1
            If Not cpoly.Parts.Part(0).Points(0).Equals(cpoly.Parts.Part(0).Points(i)) Then
                If radcomp.Compare(cpoly.Parts.Part(0).Points(j), cpoly.Parts.Part(0).Points(i)) = 0 Then
                    If cpoly.Parts.Part(0).Points(0).DistanceTo(cpoly.Parts.Part(0).Points(j)) < cpoly.Parts.Part(0).Points(0).DistanceTo(cpoly.Parts.Part(0).Points(i)) Then
                        cpoly.Parts.Part(0).Points(j) = cpoly.Parts.Part(0).Points(i)
                    End If
                Else
                    j = j + 1
                    cpoly.Parts.Part(0).Points(j) = cpoly.Parts.Part(0).Points(i)
                End If
            End If
        Next
        'finally actually get rid of the trash points
        ReDim Preserve cpoly.Parts.Part(0).Points(j)
        'now do the convex ear clipping algorithm
        Dim convexstack As New Stack
        convexstack.Push(cpoly.Parts.Part(0).Points(0))
        convexstack.Push(cpoly.Parts.Part(0).Points(1))
        Dim p1, p2 As MapPoint
        i = 2
        ' Each pass either accepts Points(i) and advances i when the last two stacked points turn
        ' left to it (IsLeft above 0), or drops the top point and retries the same i. Only left
        ' turns stay on the stack.
        Do While i < UBound(cpoly.Parts.Part(0).Points) + 1
            p1 = CType(convexstack.Pop, MapPoint)
            p2 = CType(convexstack.Pop, MapPoint)
            If RadialCompare.IsLeft(p2, p1, cpoly.Parts.Part(0).Points(i)) > 0 Then
                convexstack.Push(p2)
                convexstack.Push(p1)
                convexstack.Push(cpoly.Parts.Part(0).Points(i))
                i += 1
            Else
                convexstack.Push(p2)
            End If
        Loop
        ' The For bound is read once before popping, so every stacked point is moved. Popping
        ' reverses the push order: pushes P0, P1, P3 give the array P3, P1, P0, with the pivot
        ' last.
        ReDim cpoly.Parts.Part(0).Points(convexstack.Count - 1)
        For i = 0 To convexstack.Count - 1
            cpoly.Parts.Part(0).Points(i) = CType(convexstack.Pop, MapPoint)
        Next i
        Return cpoly
    End Function

    '*************Is Concave********************
    Public Function IsConcave() As Boolean
        Dim cp As Double = 0
        Dim neg As Boolean = False
        Dim pos As Boolean = False
        For i As Integer = 0 To UBound(Points)
            ' Each edge is crossed with the next one, and Mod pairs the last edge with the first.
            ' Zero products, which come from collinear edges, are ignored. The loop returns True
            ' as soon as both signs have been seen, so a convex shape whose turns all share one
            ' sign gives False.
            cp = LineSegment(i).CrossProd(LineSegment((i + 1) Mod (UBound(Points) + 1)))
            If cp < 0 Then
                neg = True
            End If
            If cp > 0 Then
                pos = True
            End If
            If neg And pos Then
                Return True
            End If
        Next
        Return False
    End Function

    '****************Polyline Length****************************************
    Public Function Length(ByVal Closed As Boolean) As Double
        Dim dTotal As Double = 0
        Dim ll As MapLineSegment
        ' Closed adds the wrap edge, unless the last vertex already repeats the first; see
        ' ToLineSegments.
        Dim mls() As MapLineSegment = ToLineSegments(Closed)
        For Each ll In mls
            dTotal += ll.Length()
        Next
        Return dTotal
    End Function
    Public Function LengthInMiles(ByVal Closed As Boolean) As Double
        Dim dTotal As Double = 0
        Dim ll As MapLineSegment
        ' Uses the same edge set as Length, but sums each segment's LengthInMiles.
        Dim mls() As MapLineSegment = ToLineSegments(Closed)
        For Each ll In mls
            dTotal += ll.LengthInMiles()
        Next
        Return dTotal
    End Function

    '****************Change Direction of A Poly *********************
    Public Function Declockwise() As MapPoints
        Dim po As New MapPoints
        ReDim po.Points(UBound(Points))
        po.Name = Name
        For l As Integer = 0 To UBound(Points)
            ' Index l goes to UBound-l, so A,B,C becomes C,B,A. Name is copied, but Pen and
            ' HatchBrush are not.
            po.Points(UBound(Points) - l) = Points(l)
        Next l
        Return po
    End Function

    '****************Generate Random Vertices for Poly****************
    Public Function RandPoints(ByVal Points As Integer, ByRef DrawingArea As PictureBox) As MapPoints
        Dim pts As New MapPoints
        ReDim pts.Points(Points - 1)
        For l As Integer = 0 To Points - 1
            pts.Points(l) = New MapPoint(Rnd() * DrawingArea.Width, Rnd() * DrawingArea.Height)
        Next l
        Return pts
    End Function

    '*********And of course we need this*************************
    Public Function Transform(ByVal T As Transforms) As MapPoints
        Dim po As New MapPoints
        ReDim po.Points(UBound(Points))
        po.Name = Name
        Dim l As Integer
        For l = 0 To UBound(Points)
            ' Each vertex is mapped through MapPoint.Transform in place order, and Name is kept on
            ' the result.
            po.Points(l) = Points(l).Transform(T)
        Next
        Return po
    End Function

    Public Overrides Function ToString() As String
        If Points Is Nothing OrElse Points.Length = 0 Then
            Return ""
        End If
        Dim sb As New Text.StringBuilder
        Dim p As MapPoint
        For Each p In Points
            sb.Append(":" & p.ToString)
        Next
        ' Every point is prefixed with ":", and Substring(1) drops the first colon, so points a
        ' and b give "a:b".
        Return sb.ToString.Substring(1)
    End Function
    Public Sub FromString(ByVal Point As String)
        'X:Y:Z....
        Dim ss() As String = Point.Split(":"c)
        ReDim Me.Points(ss.Length - 1)
        For i As Integer = 0 To ss.Length - 1
            Me.Points(i) = New MapPoint(ss(i))
        Next
    End Sub
    Public Shared Sub Swap(ByRef A As MapPoint, ByRef B As MapPoint)
        Dim T As MapPoint = A
        A = B
        B = T
    End Sub

    Public Function Extent(Optional ByVal MapCoords As MapCoordinates = Nothing) As MapRect
        If Points.Length = 0 Then Return Nothing
        'Returns the extent of the polygon as a rectangle.
        Dim r As New MapRect(Points(0).Y, Points(0).Y, Points(0).X, Points(0).X)
        Dim l As Integer
        For l = 1 To UBound(Points)
            If Points(l).X < r.Left Then r.Left = Points(l).X
            If Points(l).X > r.Right Then r.Right = Points(l).X
            If Points(l).Y > r.Top Then r.Top = Points(l).Y
            If Points(l).Y < r.Bottom Then r.Bottom = Points(l).Y
        Next l
        ' With MapCoords given, the top-left and bottom-right corners are converted to pixel
        ' coordinates, and the rectangle is rebuilt from them.
        If MapCoords IsNot Nothing Then
            Dim t As New MapPoint(r.TopLeft)
            r.Top = t.ToPixPointF(MapCoords).Y
            r.Left = t.ToPixPointF(MapCoords).X
            t = New MapPoint(r.BottomRight)
            r.Bottom = t.ToPixPointF(MapCoords).Y
            r.Right = t.ToPixPointF(MapCoords).X
        End If
        Return r
    End Function

    '*****************Relationships between Two Polygons**********************************************

    Public Function Contains(ByVal poly As MapPoints) As Boolean
        ' The first vertex of poly must be inside or on an edge of this polygon. After that, every
        ' closed edge of poly must pass the segment check against this polygon's closed edges.
        If Not IsPointIn(poly.Points(0)) AndAlso Not OnEdge(poly.Points(0), True) Then Return False
        Dim ls1() As MapLineSegment = ToLineSegments(True)
        Dim ls2() As MapLineSegment = poly.ToLineSegments(True)
        Dim lsCheck As MapLineSegment
        For Each lsCheck In ls2
            If Not Contains(lsCheck, ls1) Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Recursive segment check. If ls runs along a boundary edge, the parts of ls outside that edge
    ''' are cut off at their nearest points on it and checked again. Otherwise each boundary edge is
    ''' examined in turn, and failure at any one returns False.
    ''' </summary>
    Private Function Contains(ByVal ls As MapLineSegment, ByRef ls1() As MapLineSegment) As Boolean

        'compares each in sub rhs to each in sub lhs and tries to see if whole rhs is contained in the lhs
        Dim lshs As MapLineSegment
        For Each lshs In ls1
            If ls.IsCoincident(lshs) Then
                If lshs.Intersects(ls.Point1) Then
                    If (lshs.Intersects(ls.Point2)) Then
                        Return True
                    Else
                        Dim lsR As New MapLineSegment(ls.Point2, ls.Point2.NearestPointOnLine(lshs))
                        Return Contains(lsR, ls1)
                    End If
                Else
                    If lshs.Intersects(ls.Point2) Then
                        Dim lsR As New MapLineSegment(ls.Point1, ls.Point1.NearestPointOnLine(lshs))
                        Return Contains(lsR, ls1)
                    Else
                        Dim lsR As New MapLineSegment(ls.Point1, ls.Point1.NearestPointOnLine(lshs))
                        If Not Contains(lsR, ls1) Then Return False
                        lsR = New MapLineSegment(ls.Point2, ls.Point2.NearestPointOnLine(lshs))
                        Return Contains(lsR, ls1)
                    End If
                End If
            End If
        Next
        Dim lshs1 As MapLineSegment
        For Each lshs1 In ls1
            ' An endpoint lying on this edge settles only that end. If the other end is also on
            ' the boundary, ls is split at its midpoint and both halves are checked; otherwise the
            ' other end must be inside.
            If lshs1.Intersects(ls.Point1) Then
                If OnEdge(ls.Point2, True) Then
                    Dim mp As MapPoint = ls.MidPoint()
                    Dim lshh As New MapLineSegment(ls.Point1, mp)
                    If Not Contains(lshh, ls1) Then Return False
                    lshh = New MapLineSegment(mp, ls.Point2)
                    If Not Contains(lshh, ls1) Then Return False
                Else
                    If Not IsPointIn(ls.Point2) Then Return False
                End If
            ElseIf lshs1.Intersects(ls.Point2) Then
                If OnEdge(ls.Point1, True) Then
                    Dim mp As MapPoint = ls.MidPoint()
                    Dim lshh As New MapLineSegment(ls.Point1, mp)
                    If Not Contains(lshh, ls1) Then Return False
                    lshh = New MapLineSegment(mp, ls.Point2)
                    If Not Contains(lshh, ls1) Then Return False
                Else
                    If Not IsPointIn(ls.Point1) Then Return False
                End If
            Else
                ' A crossing in the middle of a boundary edge means ls leaves the polygon. A
                ' crossing exactly at the edge's vertex splits ls there, and both pieces are
                ' checked.
                Dim pt As MapPoint = lshs1.IntersectsLineAt(ls)
                If pt IsNot Nothing Then
                    If lshs1.Point1.Equals(pt) OrElse lshs1.Point2.Equals(pt) Then
                        Dim ln As MapLineSegment = New MapLineSegment(pt, ls.Point1)
                        If Not Contains(ln, ls1) Then Return False
                        ln = New MapLineSegment(pt, ls.Point2)
                        If Not Contains(ln, ls1) Then Return False
                    Else
                        Return False
                    End If
                End If
            End If
        Next
        Return True
    End Function
    Public Function OnEdge(ByVal p As MapPoint, ByVal ClosePoly As Boolean) As Boolean
        Dim ls() As MapLineSegment = ToLineSegments(ClosePoly)
        Return OnEdge(p, ls)
    End Function
    Public Function OnEdge(ByVal p As MapPoint, ByVal ls() As MapLineSegment) As Boolean
        Dim lsO As MapLineSegment
        For Each lsO In ls
            ' Returns on the first edge that the point lies on.
            If Not lsO.Intersects(p) Then Continue For
            Return True
        Next
        Return False
    End Function
    Public Function CompletelyContains(ByVal thispart As MapPoints) As Boolean
        ' Stricter than Contains. The first vertex must pass IsPointIn with no allowance for lying
        ' on an edge, and any pair of edges that Intersects reports fails the test, so touching
        ' the boundary gives False.
        If Not IsPointIn(thispart.Points(0)) Then Return False
        Dim ls1() As MapLineSegment = ToLineSegments(True)
        Dim ls2() As MapLineSegment = thispart.ToLineSegments(True)
        Dim lshs As MapLineSegment
        For Each lshs In ls1
            Dim lshh As MapLineSegment
            For Each lshh In ls2
                If lshs.Intersects(lshh) Then Return False
            Next
        Next
        Return True
    End Function
End Class
End Namespace
