' Represents an open polyline made of one or more parts, each an independent list of points, and
' builds it from points, segments, coordinates, parts or a comma-prefixed string. Intersection and
' distance queries split the line into segments with Parts.ToLineSegments and ask the other shape
' about each segment through late-bound calls. Splice, Splicer and CanSplice join parts whose end
' points lie within a tolerance in miles, and SpliceAndCut uses the joined result to pull out the
' stretch between two points. Simplify and Transform work on copies, so the original line is left
' unchanged.
Option Explicit On 

Imports System.Drawing

Namespace PolyMap

    ''' <summary>
    ''' ClosePoly is set False so segments and lengths run only between consecutive points, without
    ''' a closing leg from the last point back to the first.
    ''' </summary>
    Public Class MapLine
        Inherits MapShape

        Public Sub New()
            ClosePoly = False
        End Sub
        Public Sub New(ByVal objParts As MapParts, Optional ByVal Named As String = "")
            ClosePoly = False
            Parts = objParts
            Name = Named
        End Sub
        Public Sub New(ByVal Point1 As MapPoint, ByVal Point2 As MapPoint, Optional ByVal Named As String = "")
            Dim NewPoints As New MapPoints
            NewPoints.Add(Point1)
            NewPoints.Add(Point2)
            Parts = New MapParts(NewPoints, "")
            Name = Named
        End Sub
        ''' <summary>
        ''' The segment's end coordinates go into fresh MapPoint objects, so this line shares no
        ''' point objects with the segment.
        ''' </summary>
        Public Sub New(ByVal LineSegment As MapLineSegment, Optional ByVal Named As String = "")
            Dim NewPoints As New MapPoints
            NewPoints.Add(New MapPoint(LineSegment.Point1.X, LineSegment.Point1.Y, ""))
            NewPoints.Add(New MapPoint(LineSegment.Point2.X, LineSegment.Point2.Y, ""))
            Parts = New MapParts(NewPoints, "")
            Name = Named
        End Sub
        Public Sub New(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, Optional ByVal Named As String = "")
            ClosePoly = False
            Dim NewPoints As New MapPoints
            NewPoints.Add(New MapPoint(x1, y1, ""))
            NewPoints.Add(New MapPoint(x2, y2, ""))
            Parts = New MapParts(NewPoints, "")
            Name = Named
        End Sub
        ''' <summary>
        ''' The text before the first comma becomes Name and the rest is parsed by FromString; for
        ''' example "Road,..." gives the name "Road". If the text has no comma, IndexOf returns -1,
        ''' so FromString receives the whole text and Substring(0, -1) then throws.
        ''' </summary>
        Public Sub New(ByVal LanletraData As String)
            ClosePoly = False
            FromString(LanletraData.Substring(LanletraData.IndexOf(",") + 1))
            Name = LanletraData.Substring(0, LanletraData.IndexOf(","))
        End Sub
        Public Sub New(ByVal StringPoints As String, ByVal Named As String)
            ClosePoly = False
            FromString(StringPoints)
            Name = Named
        End Sub
        ''' <summary>
        ''' Copy constructor. Parts are rebuilt through a new MapParts, while Pen and HatchBrush are
        ''' assigned straight from the source line.
        ''' </summary>
        Public Sub New(ByVal MLine As MapLine)
            ClosePoly = False
            Name = MLine.Name
            Pen = MLine.Pen
            HatchBrush = MLine.HatchBrush
            Parts = New MapParts(MLine.Parts, Name)
        End Sub


        ''' <summary>
        ''' There is no tolerance: the point must be at distance exactly zero, so floating-point
        ''' rounding can make a point that lies on the line return False.
        ''' </summary>
        Public Overloads Function Intersects(ByVal Point As MapPoint) As Boolean
            Return (Point.DistanceTo(Me) = 0)
        End Function
        Public Overloads Function Intersects(ByVal Line As MapLineSegment) As Boolean
            Return _Intersects(Line)
        End Function
        Public Overloads Function Intersects(ByVal Line As MapLine) As Boolean
            Return _Intersects(Line)
        End Function
        Public Overloads Function Intersects(ByVal Polygon As MapPoly) As Boolean
            Return _Intersects(Polygon)
        End Function


        ''' <summary>
        ''' Shape is late bound, so any object with an Intersects method accepting a MapLineSegment
        ''' works. Each segment of this line is tested in turn, and the loop returns at the first
        ''' hit.
        ''' </summary>
        Private Function _Intersects(ByVal Shape As Object) As Boolean
            Dim MLS As MapLineSegment
            Dim Segments As MapLineSegment() = Parts.ToLineSegments

            For Each MLS In Segments
                If Shape.intersects(MLS) Then
                    Return True
                End If
            Next MLS

            Return False
        End Function

        Public Overloads Function DistanceTo(ByVal Point As MapPoint) As Double
            Return _DistanceTo(Point)
        End Function
        Public Overloads Function DistanceToInMiles(ByVal Point As MapPoint) As Double
            Return _DistanceTo(Point, True)
        End Function
        Public Overloads Function DistanceTo(ByVal Line As MapLineSegment) As Double
            Return _DistanceTo(Line)
        End Function
        Public Overloads Function DistanceToInMiles(ByVal Line As MapLineSegment) As Double
            Return _DistanceTo(Line, True)
        End Function
        Public Overloads Function DistanceTo(ByVal Line As MapLine) As Double
            Return _DistanceTo(Line)
        End Function
        Public Overloads Function DistanceToInMiles(ByVal Line As MapLine) As Double
            Return _DistanceTo(Line, True)
        End Function
        Public Overloads Function DistanceTo(ByVal Polygon As MapPoly) As Double
            Return _DistanceTo(Polygon)
        End Function
        Public Overloads Function DistanceToInMiles(ByVal Polygon As MapPoly) As Double
            Return _DistanceTo(Polygon, True)
        End Function
        ''' <summary>
        ''' The minimum is seeded with the distance from shape to the first vertex, then lowered
        ''' over every segment. An empty line makes ls(0) throw. IIf is an ordinary function, so
        ''' both the miles and the plain distance are computed on every step and only one result is
        ''' kept.
        ''' </summary>
        Private Function _DistanceTo(ByVal shape As Object, Optional ByVal InMiles As Boolean = False) As Double
            Dim Ans As Double
            Dim ls As MapLineSegment() = Parts.ToLineSegments(ClosePoly)
            Dim Leg As MapLineSegment
            Dim DTO As Double

            DTO = CDbl(IIf(InMiles, shape.DistanceToInMiles(ls(0).Point1), shape.DistanceTo(ls(0).Point1)))
            For Each Leg In ls
                Ans = CDbl(IIf(InMiles, shape.DistanceToInMiles(Leg), shape.DistanceTo(Leg)))

                If Ans < DTO Then
                    DTO = Ans
                End If
            Next Leg
            Return DTO
        End Function


        ''' <summary>
        ''' Every part is copied into new MapPoints before the new line is built, so _Simplify
        ''' changes only the copy and this line's points stay untouched.
        ''' </summary>
        Public Function Simplify(Optional ByVal Tol As Double = 0.0002) As MapLine
            Dim p As New MapParts
            Dim p2 As MapPoints
            Dim ps As MapPoints
            For Each p2 In Me.Parts.Part
                ps = New MapPoints(p2, "")
                p.Add(ps)
            Next p2

            Dim ml As New MapLine(p, "")
            ml.Name = Me.Name
            ml._Simplify(Tol)
            Return ml

        End Function
        ''' <summary>
        ''' Builds Parts random polylines with Sides vertices each, with coordinates inside the
        ''' PictureBox's width and height. While p.Complex is True, the newest vertex is redrawn.
        ''' Tries is counted before the check, so the eleventh draw jumps to Complex and restarts
        ''' the whole part from a new first point.
        ''' </summary>
        Public Shared Function RandLine(ByVal Sides As Integer, ByRef DrawingArea As PictureBox, Optional ByVal Parts As Integer = 1) As MapLine
            Dim ml As New MapLine(New MapParts(New MapPoints, ""), "")
            Dim p As MapLine
            Dim i As Integer
            Dim k As Integer
            Dim Tries As Integer

            For k = 0 To Parts - 1
Complex:
                p = New MapLine(New MapParts(New MapPoints, ""), "")
                p.Parts.Part(0).Points = New MapPoint(0) {}
                p.Parts.Part(0).Points(0) = New MapPoint(Rnd() * DrawingArea.Width, Rnd() * DrawingArea.Height, "")
                For i = 1 To Sides - 1
                    ReDim Preserve p.Parts.Part(0).Points(i)
                    Tries = 0
TryAgain:
                    p.Parts.Part(0).Points(i) = New MapPoint(Rnd() * DrawingArea.Width, Rnd() * DrawingArea.Height, "")
                    Tries += 1
                    If Tries > 10 Then
                        GoTo Complex
                    End If
                    If p.Complex Then GoTo TryAgain
                Next i
                ' ReDim Preserve grows the result to k+1 parts. Part 0 is overwritten by the first
                ' random part, which replaces the empty part created with ml.
                ReDim Preserve ml.Parts.Part(k)
                ml.Parts.Part(k) = p.Parts.Part(0)
            Next k

            Return ml
        End Function
        ''' <summary>
        ''' The copy constructor makes the duplicate, so TransformMe changes only the returned line.
        ''' </summary>
        Public Function Transform(ByVal T As Transforms) As MapLine
            Dim MP As New MapLine(Me)
            MP.TransformMe(T)
            Return MP
        End Function


        ''' <summary>
        ''' Each segment is buffered on its own, and the buffers are unioned one by one. A line with
        ''' no segments leaves Ans as Nothing, and Nothing is returned.
        ''' </summary>
        Public Function Buffer(ByVal BufferAsMiles As Double, Optional ByVal Circle As Boolean = False) As MapPoly
            Dim Ans As MapPoly
            Dim ls() As MapLineSegment = Parts.ToLineSegments(ClosePoly)

            For Each Leg As MapLineSegment In ls
                If Ans Is Nothing Then
                    Ans = Leg.Buffer(BufferAsMiles, Circle)
                Else
                    Ans = Ans.Union(Leg.Buffer(BufferAsMiles, Circle))
                End If
            Next Leg

            Return Ans
        End Function

        ''' <summary>
        ''' Returns one midpoint per part, in part order; an empty part yields Nothing in its slot.
        ''' </summary>
        Public Function Centers() As MapPoints
            Dim MP As New MapPoints
            ReDim MP.Points(Parts.Count - 1)
            For i As Integer = 0 To Parts.Count - 1
                MP.Points(i) = Center(Parts.Part(i))
            Next i
            Return MP
        End Function
        ''' <summary>
        ''' Walks the vertices, adding up segment lengths in miles, until the next segment would
        ''' pass half the total length, then interpolates inside that segment. For example, with
        ''' legs of 3 and 7 miles the half is 5: the first leg brings RunningLength to 3, the second
        ''' passes 5, and d = (5-3)/7 = 2/7 along the second leg. The interpolation is linear in
        ''' X/Y, while the lengths are measured in miles.
        ''' </summary>
        Private Function Center(ByVal ps As MapPoints) As MapPoint
            If ps.Points.Length = 0 Then Return Nothing
            If ps.Points.Length = 1 Then Return New MapPoint(ps.Points(0), "")
            Dim TotalLength As Double = ps.LengthInMiles(ClosePoly)
            If TotalLength = 0 Then Return New MapPoint(ps.Points(0), "")
            Dim RunningLength As Double = 0
            Dim h As Double
            Dim j As Integer = 0
            Dim d As Double

            Do
                h = ps.Points(j).DistanceToInMiles(ps.Points(j + 1))
                If RunningLength + h > TotalLength / 2 Then
                    Exit Do
                End If
                RunningLength += h
                j += 1
            Loop
            d = (TotalLength / 2 - RunningLength) / h
            Return New MapPoint( _
                ps.Points(j).X + (ps.Points(j + 1).X - ps.Points(j).X) * d, _
                ps.Points(j).Y + (ps.Points(j + 1).Y - ps.Points(j).Y) * d, "")
        End Function

        ''' <summary>
        ''' Uses only its arguments, not this line's own parts. After splicing, each part is scanned
        ''' for the last segment within tolerance of p1 and of p2, since later matches overwrite
        ''' earlier ones. The first part where both are found decides the result; if none qualifies,
        ''' Nothing is returned.
        ''' </summary>
        Public Function SpliceAndCut(ByVal ls() As MapLine, ByVal ToleranceInMiles As Double, ByVal p1 As MapPoint, ByVal p2 As MapPoint) As MapLine
            Dim Ans As New MapLine
            Dim Ls2 As MapLine
            Dim Leg As MapLineSegment
            Dim StartPoint As Integer, Endpoint As Integer, Temp As Integer

            Ls2 = Splice(ls, ToleranceInMiles)
            For j As Integer = 0 To Ls2.Parts.Part.Length - 1
                StartPoint = -1
                Endpoint = -1
                For i As Integer = 0 To Ls2.Parts.Part(j).Points.Length - 2
                    Leg = New MapLineSegment(Ls2.Parts.Part(j).Points(i), Ls2.Parts.Part(j).Points(i + 1), "")
                    If p1.DistanceToInMiles(Leg) <= ToleranceInMiles Then StartPoint = i
                    If p2.DistanceToInMiles(Leg) <= ToleranceInMiles Then Endpoint = i
                Next i
                If StartPoint <> -1 AndAlso Endpoint <> -1 Then
                    ' When both points fall on the same segment, the result is simply the
                    ' two-point line p1–p2.
                    If StartPoint = Endpoint Then
                        ReDim Preserve Ans.Parts.Part(0)
                        Ans.Parts.Part(Ans.Parts.Part.Length - 1) = New MapPoints
                        ReDim Ans.Parts.Part(Ans.Parts.Part.Length - 1).Points(1)
                        Ans.Parts.Part(Ans.Parts.Part.Length - 1).Points(0) = New MapPoint(p1, "")
                        Ans.Parts.Part(Ans.Parts.Part.Length - 1).Points(1) = New MapPoint(p2, "")
                        Return Ans
                    Else
                        ' Swapping makes p1 the earlier point along the part, so the copied
                        ' vertices run forward.
                        If Endpoint < StartPoint Then
                            Temp = StartPoint
                            StartPoint = Endpoint
                            Endpoint = Temp
                            Dim Temp2 As MapPoint = p1
                            p1 = p2
                            p2 = Temp2
                        End If

                        ReDim Preserve Ans.Parts.Part(0)
                        Ans.Parts.Part(Ans.Parts.Part.Length - 1) = New MapPoints
                        ' For example, StartPoint=1 and Endpoint=3 gives four slots: p1, vertices
                        ' 2 and 3, then p2.
                        ReDim Ans.Parts.Part(Ans.Parts.Part.Length - 1).Points(Endpoint - StartPoint + 1)
                        Ans.Parts.Part(Ans.Parts.Part.Length - 1).Points(0) = New MapPoint(p1, "")
                        For k As Integer = StartPoint + 1 To Endpoint
                            Ans.Parts.Part(Ans.Parts.Part.Length - 1).Points(k - StartPoint) = New MapPoint(Ls2.Parts.Part(j).Points(k), "")
                        Next k
                        Ans.Parts.Part(Ans.Parts.Part.Length - 1).Points(Endpoint - StartPoint + 1) = New MapPoint(p2, "")
                        Return Ans
                    End If

                End If
            Next j
            Return Nothing
        End Function

        ''' <summary>
        ''' Every part of every input line is copied into one flat list, with a Valid flag for each
        ''' part. In a single forward pass, part i is merged into the first later valid part j it
        ''' can join: the merged chain is stored in j and i is marked invalid, so chains keep
        ''' growing toward higher indices. Earlier indices are not revisited. With no parts at all,
        ''' the result has an empty part array.
        ''' </summary>
        Public Function Splice(ByVal ls() As MapLine, ByVal ToleranceInMiles As Double) As MapLine
            Dim NumLines As Integer
            Dim TotalSegments As Integer = 0

            For i As Integer = 0 To ls.Length - 1
                TotalSegments += ls(i).Parts.Part.Length
            Next i

            Dim Valid(TotalSegments - 1) As Boolean
            Dim AllParts(TotalSegments - 1) As MapPoints
            NumLines = 0

            For i As Integer = 0 To ls.Length - 1
                For j As Integer = 0 To ls(i).Parts.Part.Length - 1
                    Valid(NumLines + j) = True
                    AllParts(NumLines + j) = New MapPoints(ls(i).Parts.Part(j), "")
                Next j
                NumLines += ls(i).Parts.Part.Length
            Next i

            Dim SplSegments As Integer = 0

            For i As Integer = 0 To TotalSegments - 1
                For j As Integer = i + 1 To TotalSegments - 1

                    If i <> j AndAlso Valid(i) AndAlso Valid(j) AndAlso CanSplice(AllParts(i), AllParts(j), ToleranceInMiles) Then
                        AllParts(j) = Splicer(AllParts(i), AllParts(j), ToleranceInMiles).Parts.Part(0)
                        Valid(i) = False
                        SplSegments += 1
                        Exit For
                    End If

                Next j
            Next i

            Dim Ans As New MapLine
            ' Each merge removes exactly one part, so the surviving count is TotalSegments minus
            ' SplSegments.
            ReDim Ans.Parts.Part(TotalSegments - 1 - SplSegments)
            NumLines = 0

            For i As Integer = 0 To TotalSegments - 1
                If Valid(i) Then
                    Ans.Parts.Part(NumLines) = AllParts(i)
                    NumLines += 1
                End If
            Next i

            Return Ans
        End Function
        ''' <summary>
        ''' The four end-point pairings are tried in this order: start–start (a reversed, then b),
        ''' end–start (a, then b), start–end (b, then a), and end–end (a, then b reversed). Both
        ''' touching points are kept. For example, a=[A1,A2] and b=[B1,B2] with A1 near B1 give
        ''' [A2,A1,B1,B2]. If no end points are close, the result has two separate parts.
        ''' </summary>
        Public Function Splicer(ByVal a As MapPoints, ByVal b As MapPoints, ByVal ToleranceInMiles As Double) As MapLine
            Dim Ans As New MapLine

            If a.Points(0).DistanceToInMiles(b.Points(0)) <= ToleranceInMiles Then
                ReDim Ans.Parts.Part(0)
                Ans.Parts.Part(0) = New MapPoints
                ReDim Ans.Parts.Part(0).Points(a.Points.Length + b.Points.Length - 1)

                For i As Integer = a.Points.Length - 1 To 0 Step -1
                    Ans.Parts.Part(0).Points(a.Points.Length - 1 - i) = New MapPoint(a.Points(i), "")
                Next i

                For j As Integer = 0 To b.Points.Length - 1
                    Ans.Parts.Part(0).Points(a.Points.Length + j) = New MapPoint(b.Points(j), "")
                Next j

            ElseIf a.Points(a.Points.Length - 1).DistanceToInMiles(b.Points(0)) <= ToleranceInMiles Then
                ReDim Ans.Parts.Part(0)
                Ans.Parts.Part(0) = New MapPoints(a, "")
                ReDim Preserve Ans.Parts.Part(0).Points(a.Points.Length + b.Points.Length - 1)

                For j As Integer = 0 To b.Points.Length - 1
                    Ans.Parts.Part(0).Points(a.Points.Length + j) = New MapPoint(b.Points(j), "")
                Next j

            ElseIf a.Points(0).DistanceToInMiles(b.Points(b.Points.Length - 1)) <= ToleranceInMiles Then
                ReDim Ans.Parts.Part(0)
                Ans.Parts.Part(0) = New MapPoints(b, "")
                ReDim Preserve Ans.Parts.Part(0).Points(a.Points.Length + b.Points.Length - 1)

                For i As Integer = 0 To a.Points.Length - 1
                    Ans.Parts.Part(0).Points(b.Points.Length + i) = New MapPoint(a.Points(i), "")
                Next i

            ElseIf a.Points(a.Points.Length - 1).DistanceToInMiles(b.Points(b.Points.Length - 1)) <= ToleranceInMiles Then
                ReDim Ans.Parts.Part(0)
                Ans.Parts.Part(0) = New MapPoints
                ReDim Ans.Parts.Part(0).Points(a.Points.Length + b.Points.Length - 1)

                For j As Integer = b.Points.Length - 1 To 0 Step -1
                    Ans.Parts.Part(0).Points(a.Points.Length + b.Points.Length - 1 - j) = New MapPoint(b.Points(j), "")
                Next j

                For i As Integer = 0 To a.Points.Length - 1
                    Ans.Parts.Part(0).Points(i) = New MapPoint(a.Points(i), "")
                Next i
            Else
                ReDim Ans.Parts.Part(1)
                Ans.Parts.Part(0) = New MapPoints(a, "")
                Ans.Parts.Part(1) = New MapPoints(b, "")
            End If

            Return Ans
        End Function

        ''' <summary>
        ''' Runs the same four tests as Splicer, so whenever this returns True, Splicer yields a
        ''' single part. A part with no points makes the index lookups throw.
        ''' </summary>
        Public Function CanSplice(ByVal a As MapPoints, ByVal b As MapPoints, ByVal ToleranceInMiles As Double) As Boolean
            Return (a.Points(0).DistanceToInMiles(b.Points(0)) <= ToleranceInMiles OrElse _
                a.Points(a.Points.Length - 1).DistanceToInMiles(b.Points(0)) <= ToleranceInMiles OrElse _
                a.Points(0).DistanceToInMiles(b.Points(b.Points.Length - 1)) <= ToleranceInMiles OrElse _
                 a.Points(a.Points.Length - 1).DistanceToInMiles(b.Points(b.Points.Length - 1)) <= ToleranceInMiles)
        End Function

    End Class

End Namespace
