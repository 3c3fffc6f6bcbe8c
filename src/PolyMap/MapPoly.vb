' Models a polygon made of one or more point rings (Parts.Part, each a MapPoints) on top of
' MapShape, with ClosePoly set to True by every constructor and passed on to Parts.ToLineSegments
' and MapPoints.Count. Point, segment, line and polygon tests reduce to ring containment (a point
' inside an odd number of rings is inside) plus pairwise segment crossings. Union, Intersection
' and Difference share one path: for each pair of rings the nested cItables class records every
' crossing in builditable, then WalkEdges traces new rings by switching rings at each crossing,
' and Union keeps only the outer ring of each walk through FindOuterPart. Measurement, generator
' and fitting methods return new MapPoly objects or lists, but builditable can move vertices of
' the rings it is handed, including Me's own rings in Intersection and Difference.
#Region "Imports"

#End Region

Namespace PolyMap

    ''' <summary>
    ''' A MapShape whose Parts holds rings that are read as one area: rings nested inside other
    ''' rings act as holes through the odd/even count in IsPointIn, and ring orientation decides how
    ''' signed areas and the crossing walk behave.
    ''' </summary>
    Public Class MapPoly

        Inherits MapShape

        ''' <summary>
        ''' Every constructor sets ClosePoly first, so later calls that pass ClosePoly to
        ''' ToLineSegments or Count see the same closed setting whichever constructor built the
        ''' shape.
        ''' </summary>
        Public Sub New()
            ClosePoly = True
        End Sub

        ''' <summary>
        ''' Stores objParts as given, without building a new MapParts, so later changes to that
        ''' MapParts object show through this polygon.
        ''' </summary>
        Public Sub New(ByVal objParts As MapParts, Optional ByVal Named As String = "")
            ClosePoly = True
            Parts = objParts
            Name = Named
        End Sub

        ''' <summary>
        ''' The text before the first comma becomes Name and the rest goes to FromString; for
        ''' "abc,rest" Name is "abc" and FromString gets "rest". With no comma, IndexOf returns -1,
        ''' so FromString gets the whole string and Substring(0, -1) then throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Sub New(ByVal LanletraData As String)
            ClosePoly = True
            FromString(LanletraData.Substring(LanletraData.IndexOf(",") + 1))
            Name = LanletraData.Substring(0, LanletraData.IndexOf(","))
        End Sub

        ''' <summary>
        ''' Unlike the single-string constructor, the name comes in separately and the whole of
        ''' StringPoints is parsed by FromString.
        ''' </summary>
        Public Sub New(ByVal StringPoints As String, ByVal Named As String)
            ClosePoly = True
            FromString(StringPoints)
            Name = Named
        End Sub

        ''' <summary>
        ''' Pen and HatchBrush are assigned from the source polygon, while Parts is rebuilt through
        ''' the MapParts(parts, name) constructor using the name just copied.
        ''' </summary>
        Public Sub New(ByVal Poly As MapPoly)
            ClosePoly = True
            Name = Poly.Name
            Pen = Poly.Pen
            HatchBrush = Poly.HatchBrush
            Parts = New MapParts(Poly.Parts, Name)
        End Sub

#Region "IspointIn,Intersects and ContainsExtentsOf"

        ''' <summary>
        ''' Counts how many rings report the point inside and returns True for an odd count; a point
        ''' inside an outer ring and also inside a ring nested in it gives 2, so it falls in the
        ''' hole and the result is False.
        ''' </summary>
        Public Function IsPointIn(ByVal Point As MapPoint) As Boolean

            Dim Crossings As Integer = 0
            Dim y1 As Double = 0
            Dim y2 As Double = 0

            ' Each ring is tested on its own through MapPoints.IsPointIn; rings are not checked
            ' against each other, so the result is meaningful only when rings nest or are
            ' disjoint.
            For Each ThisPart As MapPoints In Parts.Part
                If ThisPart.IsPointIn(Point) Then
                    Crossings = Crossings + 1
                End If
            Next

            ' An empty ring list leaves Crossings at 0, so the result is False.
            Return (Crossings Mod 2 = 1)
        End Function

        ''' <summary>
        ''' A point intersects the polygon exactly when it lies inside by the odd/even ring rule.
        ''' </summary>
        Public Function Intersects(ByVal Point As MapPoint) As Boolean
            Return IsPointIn(Point)
        End Function

        ''' <summary>
        ''' Two cases are covered in turn: an endpoint inside the area catches segments that lie
        ''' wholly inside, and the edge crossing loop catches segments that pass through with both
        ''' ends outside.
        ''' </summary>
        Public Function Intersects(ByVal Line As MapLineSegment) As Boolean
            'Check to see if the line overlaps the poly
            If IsPointIn(Line.Point1) Or IsPointIn(Line.Point2) Then
                Return True
            End If

            'Check to see if the line only crosses the poly
            Dim Lines As MapLineSegment() = Parts.ToLineSegments(ClosePoly)
            ' Edges come from every ring, so crossing a hole's boundary also counts as
            ' intersecting.
            For Each ThisLine As MapLineSegment In Lines
                If ThisLine.Intersects(Line) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Any vertex of the line inside the polygon gives True at once; otherwise the line's
        ''' segments, built unclosed with False, are crossed against every polygon edge.
        ''' </summary>
        Public Function Intersects(ByVal Line As MapLine) As Boolean

            'Check to see if the line overlaps the poly
            For Each ThisPart As MapPoints In Line.Parts.Part
                For Each ThisPoint As MapPoint In ThisPart.Points
                    If IsPointIn(ThisPoint) Then
                        Return True
                    End If
                Next
            Next

            Dim myLines As MapLineSegment() = Parts.ToLineSegments(ClosePoly)
            ' False keeps the line open, so no closing segment from its last point back to its
            ' first is tested.
            Dim otherLines As MapLineSegment() = Line.Parts.ToLineSegments(False)

            For Each myLine As MapLineSegment In myLines
                For Each otherLine As MapLineSegment In otherLines
                    If myLine.Intersects(otherLine) Then
                        Return True
                    End If
                Next
            Next

            Return False

        End Function

        ''' <summary>
        ''' Runs the cheap bounding box test first, then vertex containment in both directions, then
        ''' edge crossings; all three are needed because a small polygon inside a big one has no
        ''' crossing edges, while two shapes overlapping like a plus sign have no vertex inside the
        ''' other.
        ''' </summary>
        Public Function Intersects(ByVal Poly As MapPoly) As Boolean
            ' Disjoint extents rule out any overlap, so the per-point and per-edge loops are
            ' skipped.
            If Not IntersectsExtents(Poly) Then
                Return False
            End If

            For Each otherPart As MapPoints In Poly.Parts.Part
                For Each otherPoint As MapPoint In otherPart.Points
                    If IsPointIn(otherPoint) Then
                        Return True
                    End If
                Next
            Next

            ' The reverse check catches Me lying wholly inside poly, where none of poly's vertices
            ' fall inside Me.
            For Each myPart As MapPoints In Parts.Part
                For Each myPoint As MapPoint In myPart.Points
                    If Poly.IsPointIn(myPoint) Then
                        Return True
                    End If
                Next
            Next

            ' Each shape uses its own ClosePoly setting when its rings are turned into edges.
            Dim myLines As MapLineSegment() = Parts.ToLineSegments(ClosePoly)
            Dim otherLines As MapLineSegment() = Poly.Parts.ToLineSegments(Poly.ClosePoly)

            For Each myLine As MapLineSegment In myLines
                For Each otherLine As MapLineSegment In otherLines
                    If myLine.Intersects(otherLine) Then
                        Return True
                    End If
                Next
            Next

            Return False
        End Function

        ''' <summary>
        ''' Treats Top as the larger vertical value and Bottom as the smaller; extents that only
        ''' touch still count as intersecting because every test is strict. For this box Left 0,
        ''' Right 1 and another with Left 2, 1 &lt; 2 so the result is False.
        ''' </summary>
        Public Function IntersectsExtents(ByVal poly As MapPoly) As Boolean
            Dim thisExtent As MapRect = Me.Extent(Nothing)
            Dim polyExtent As MapRect = poly.Extent(Nothing)
            ' The four tests check for a gap on the right, the left, above and below; any one gap
            ' separates the boxes.
            If thisExtent.Right < polyExtent.Left OrElse polyExtent.Right < thisExtent.Left OrElse thisExtent.Top < polyExtent.Bottom OrElse polyExtent.Top < thisExtent.Bottom Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' All four bounds compare inclusively, so two identical extents contain each other and the
        ''' result is True.
        ''' </summary>
        Public Function ContainsExtents(ByVal poly As MapPoly) As Boolean
            Dim thisExtent As MapRect = Me.Extent(Nothing)
            Dim polyExtent As MapRect = poly.Extent(Nothing)

            If Not (thisExtent.Bottom <= polyExtent.Bottom) Then Return False
            If Not (thisExtent.Top >= polyExtent.Top) Then Return False
            If Not (thisExtent.Left <= polyExtent.Left) Then Return False
            If Not (thisExtent.Right >= polyExtent.Right) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Every ring of poly must be completely contained by some single ring of Me; a poly whose
        ''' part array is empty passes the loop and gives True.
        ''' </summary>
        Public Function CompletelyContains(ByVal poly As MapPoly) As Boolean
            For Each thispart As MapPoints In poly.Parts.Part
                If Not CompletelyContains(thispart) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Only Me's rings whose extent contains the ring's extent are handed to
        ''' MapPoints.CompletelyContains, which skips the costlier ring test for rings that cannot
        ''' hold it.
        ''' </summary>
        Public Function CompletelyContains(ByVal thispart As MapPoints) As Boolean
            Dim thisextent As MapRect = thispart.Extent(Nothing)
            For Each Me_part As MapPoints In Parts.Part
                ' The MapRect.Contains test is a filter only; the final answer comes from the ring
                ' level test on the next line.
                If Me_part.Extent(Nothing).Contains(thisextent) Then
                    If Me_part.CompletelyContains(thispart) Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Same structure as CompletelyContains(MapPoly), but each ring is judged by
        ''' MapPoints.Contains instead of MapPoints.CompletelyContains.
        ''' </summary>
        Public Function Contains(ByVal poly As MapPoly) As Boolean
            For Each thispart As MapPoints In poly.Parts.Part
                If Not Contains(thispart) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' A ring counts as contained when one of Me's rings both encloses its extent and passes
        ''' MapPoints.Contains; the first such ring ends the search.
        ''' </summary>
        Public Function Contains(ByVal thispart As MapPoints) As Boolean
            Dim thisextent As MapRect = thispart.Extent(Nothing)
            For Each Me_part As MapPoints In Parts.Part
                If Me_part.Extent(Nothing).Contains(thisextent) Then
                    If Me_part.Contains(thispart) Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function


        ''' <summary>
        ''' Decides containment by subtraction: after two quick rejections it computes poly minus Me
        ''' and treats an empty remainder as proof that poly lies inside Me.
        ''' </summary>
        Public Function ContainsD(ByVal poly As MapPoly) As Boolean

            If Not IntersectsExtents(poly) Then
                Return False
            End If

            ' Only the very first vertex of poly's first ring is tested, so poly must have at
            ' least one ring with at least one point.
            If Not IsPointIn(poly.Parts.Part(0).Points(0)) Then
                Return False
            End If

            ' Difference receives Me as the shape to subtract, so temp holds the parts of poly
            ' outside Me.
            Dim temp As MapPoly = poly.Difference(Me)

            ' Difference returns Nothing when no ring survives, which is the contained case; an
            ' empty part array in a returned shape is accepted the same way.
            Return (temp Is Nothing OrElse temp.Parts.Part Is Nothing)

        End Function

#End Region

#Region "Distance To Methods"

        ''' <summary>
        ''' The public DistanceTo and DistanceToInMiles overloads share one private worker per
        ''' argument type, differing only in the InMiles flag.
        ''' </summary>
        Public Function DistanceTo(ByVal Point As MapPoint) As Double
            Return _DistanceTo(Point)
        End Function

        Public Function DistanceToInMiles(ByVal Point As MapPoint) As Double
            Return _DistanceTo(Point, True)
        End Function

        ''' <summary>
        ''' Returns the smallest distance from the point to any edge of any ring. It is seeded with
        ''' the distance to the first edge's start point, so the shape must yield at least one
        ''' segment or lineSegments(0) fails.
        ''' </summary>
        Private Function _DistanceTo(ByVal point As MapPoint, Optional ByVal InMiles As Boolean = False) As Double
            Dim thisDistance As Double
            Dim lineSegments As MapLineSegment() = Me.Parts.ToLineSegments(Me.ClosePoly)
            ' IIf evaluates both of its branches, so the miles and plain distances are both
            ' computed each time and the flag only picks which one is kept.
            thisDistance = IIf(InMiles, point.DistanceToInMiles(lineSegments(0).Point1), point.DistanceTo(lineSegments(0).Point1))
            Dim rtnDistance As Double = thisDistance
            ' The loop includes the first segment again, so the seed can only be lowered, never
            ' kept above a real segment distance.
            For Each thisLine As MapLineSegment In lineSegments
                thisDistance = IIf(InMiles, point.DistanceToInMiles(thisLine), point.DistanceTo(thisLine))
                If thisDistance < rtnDistance Then
                    rtnDistance = thisDistance
                End If
            Next
            Return rtnDistance
        End Function

        Public Function DistanceTo(ByVal Line As MapLineSegment) As Double
            Return _DistanceTo(Line)
        End Function

        Public Function DistanceToInMiles(ByVal Line As MapLineSegment) As Double
            Return _DistanceTo(Line, True)
        End Function

        ''' <summary>
        ''' Minimum over Me's edges of each edge's distance to the given segment, seeded from the
        ''' first edge, which must exist.
        ''' </summary>
        Private Function _DistanceTo(ByVal line As MapLineSegment, Optional ByVal InMiles As Boolean = False) As Double

            Dim thisDistance As Double
            Dim myLines As MapLineSegment() = Me.Parts.ToLineSegments(Me.ClosePoly)
            thisDistance = IIf(InMiles, myLines(0).DistanceToInMiles(line), myLines(0).DistanceTo(line))
            Dim rtnDistance As Double = thisDistance
            For Each myLine As MapLineSegment In myLines
                thisDistance = IIf(InMiles, myLine.DistanceToInMiles(line), myLine.DistanceTo(line))
                If thisDistance < rtnDistance Then
                    rtnDistance = thisDistance
                End If
            Next
            Return rtnDistance

        End Function

        Public Function DistanceTo(ByVal Line As MapLine) As Double
            Return _DistanceTo(Line)
        End Function

        Public Function DistanceToInMiles(ByVal Line As MapLine) As Double
            Return _DistanceTo(Line, True)
        End Function

        ''' <summary>
        ''' Compares every edge of Me with every unclosed segment of the line, so the cost grows
        ''' with the product of the two segment counts; both shapes must yield at least one segment.
        ''' </summary>
        Private Function _DistanceTo(ByVal line As MapLine, Optional ByVal InMiles As Boolean = False) As Double

            Dim thisDistance As Double
            Dim myLines As MapLineSegment() = Me.Parts.ToLineSegments(Me.ClosePoly)
            ' The line is opened with False, so its last point is not joined back to its first.
            Dim otherLines As MapLineSegment() = line.Parts.ToLineSegments(False)
            thisDistance = IIf(InMiles, myLines(0).DistanceToInMiles(otherLines(0)), myLines(0).DistanceTo(otherLines(0)))
            Dim rtnDistance As Double = thisDistance
            For Each myLine As MapLineSegment In myLines
                For Each otherLine As MapLineSegment In otherLines

                    thisDistance = IIf(InMiles, myLine.DistanceToInMiles(otherLine), myLine.DistanceTo(otherLine))
                    If thisDistance < rtnDistance Then
                        rtnDistance = thisDistance
                    End If
                Next
            Next
            Return rtnDistance
        End Function

        Public Function DistanceTo(ByVal Poly As MapPoly) As Double
            Return _DistanceTo(Poly)
        End Function

        Public Function DistanceToInMiles(ByVal Poly As MapPoly) As Double
            Return _DistanceTo(Poly, True)
        End Function

        ''' <summary>
        ''' Minimum pairwise edge distance between the two shapes, each closed by its own ClosePoly;
        ''' the distance is between boundaries, so a polygon lying inside another still gets a
        ''' positive value.
        ''' </summary>
        Private Function _DistanceTo(ByVal poly As MapPoly, Optional ByVal InMiles As Boolean = False) As Double
            Dim ThisDistance As Double
            Dim myLines As MapLineSegment() = Me.Parts.ToLineSegments(Me.ClosePoly)
            Dim otherLines As MapLineSegment() = poly.Parts.ToLineSegments(poly.ClosePoly)
            ThisDistance = IIf(InMiles, myLines(0).DistanceToInMiles(otherLines(0)), myLines(0).DistanceTo(otherLines(0)))
            Dim rtnDistance As Double = ThisDistance
            For Each myLine As MapLineSegment In myLines
                For Each otherLine As MapLineSegment In otherLines
                    ThisDistance = IIf(InMiles, myLine.DistanceToInMiles(otherLine), myLine.DistanceTo(otherLine))
                    If ThisDistance < rtnDistance Then
                        rtnDistance = ThisDistance
                    End If
                Next
            Next
            Return rtnDistance
        End Function

#End Region

#Region "Buffer, RandPoly, CreateCircle and Simplify"

        ''' <summary>
        ''' Builds a closed ring of sides points around Center from radii given in miles; Me is not
        ''' read, only the arguments. The result is a new one-ring MapPoly.
        ''' </summary>
        Public Function Circle(ByVal Center As MapPoint, ByVal RadiusMilesX As Double, ByVal RadiusMilesY As Double, ByVal sides As Integer) As MapPoly
            Dim x0 As Double = 0
            Dim y0 As Double = 0
            ' Converts the miles radii into coordinate units: the Y radius is divided by a factor
            ' that grows linearly with Center.Y, the X radius by a factor scaled by the cosine of
            ' Center.Y taken as degrees.
            RadiusMilesY /= 68.703 + (Center.Y * 0.695) / 90
            RadiusMilesX /= Math.Cos(Center.Y * Math.PI / 180) * 69.172
            ' For sides = 6 the step is 60, giving angles 0, 60, 120, 180, 240 and 300 in the loop
            ' below.
            Dim degrees_step As Double = 360 / sides
            Dim points As New MapPoints
            ' The loop stops at 360 minus one step, so the point at 360 degrees, which would
            ' repeat the one at 0, is not added.
            For i As Double = 0 To 360 - degrees_step Step degrees_step
                points.Add(CircleDegreesToXY(Center, i, RadiusMilesX, RadiusMilesY))
            Next i
            ' The MapPoly(MapParts) constructor is used, so the circle has an empty name.
            Return New MapPoly(New MapParts(points))
        End Function

        ''' <summary>
        ''' At degree 0 the point is straight below Center, since X equals Center.X and Y equals
        ''' Center.Y - radiusy; at degree 90, X becomes Center.X + radiusx and Y equals Center.Y.
        ''' </summary>
        Public Function CircleDegreesToXY(ByVal Center As MapPoint, ByVal degree As Double, ByVal radiusx As Double, ByVal radiusy As Double) As MapPoint
            Dim thisPoint As New MapPoint
            thisPoint.X = Center.X - (Math.Sin(-degree * (Math.PI / 180)) * radiusx)
            thisPoint.Y = Center.Y - (Math.Sin((90 + degree) * Math.PI / 180) * radiusy)
            Return thisPoint
        End Function

        ''' <summary>
        ''' Builds a new polygon from each ring passed through the MapPoints(MapPoints) constructor,
        ''' copies the name, and runs _Simplify on that new polygon rather than on Me; Tol is handed
        ''' straight to _Simplify.
        ''' </summary>
        Public Function Simplify(Optional ByVal Tol As Double = 0.0002) As MapPoly

            Dim newPolygon As New MapParts
            For Each thisPart As MapPoints In Parts.Part
                Dim newPart As New MapPoints(thisPart)
                newPolygon.Add(newPart)
            Next
            Dim newpoly As New MapPoly(newPolygon)
            newpoly.Name = Name
            ' _Simplify is called on the new polygon, so Me's Parts object is not the one being
            ' simplified.
            newpoly._Simplify(Tol)
            Return newpoly

        End Function

#End Region

#Region "Area Centroid, Convexhull and Declockwise"

        ''' <summary>
        ''' Absolute value of the signed sum, so rings wound in opposite directions cancel: an outer
        ''' ring wound one way with a hole wound the other way gives outer area minus hole area.
        ''' </summary>
        Public Function Area() As Double
            Return Math.Abs(AreaSigned)
        End Function

        ''' <summary>
        ''' Shoelace sum over every ring: each edge adds x(i)*y(i+1) - y(i)*x(i+1) and the total is
        ''' halved. For the square (0,0),(1,0),(1,1),(0,1) the edge terms are 0, 1, 1 and 0, giving
        ''' 2 / 2 = 1.
        ''' </summary>
        Private Function AreaSigned() As Double

            Dim Area As Double = 0
            Dim thisAddAreaPrev As Integer = 0
            For Each thisPart As MapPoints In Parts.Part
                For addArea As Integer = 0 To thisPart.Count(ClosePoly) - 1
                    ' The Mod wraps the last vertex round to vertex 0, closing each ring without
                    ' needing a repeated first point.
                    thisAddAreaPrev = (addArea + 1) Mod thisPart.Count(ClosePoly)
                    Area += thisPart.Points(addArea).X * thisPart.Points(thisAddAreaPrev).Y
                    Area -= thisPart.Points(addArea).Y * thisPart.Points(thisAddAreaPrev).X
                Next
            Next
            ' All rings go into one total before halving, so the sign reflects the combined
            ' winding of every ring.
            Area /= 2
            Return Area
        End Function

        ''' <summary>
        ''' Sums signed fan triangles per ring in coordinate units and then scales the total by two
        ''' per-unit factors, one for X and one for Y, into square miles.
        ''' </summary>
        Public Function AreaInMiles() As Double

            Dim lngfactor, latfactor As Double

            ' Both factors are taken at the Y of the very first vertex of the first ring, so one
            ' fixed scale applies to every ring; shapes spanning a large vertical range get that
            ' single scale throughout.
            lngfactor = Math.Cos(Parts.Part(0).Points(0).Y * Math.PI / 180) * 69.172
            latfactor = 68.703 + (Parts.Part(0).Points(0).Y * 0.695) / 90

            Dim polyarea As Double = 0
            For Each thisPart As MapPoints In Parts.Part
                Dim zeroth_point As New MapPoint(thisPart.Points(0))
                ' Fans each ring from its zeroth point: for a 4 point ring the loop runs for
                ' triangle = 1 and 2, giving triangles (0,1,2) and (0,2,3).
                For triangle As Integer = 1 To thisPart.Count(False) - 2
                    polyarea += New MapLineSegment(zeroth_point, thisPart.Points(triangle)).CrossProd( _
                                New MapLineSegment(zeroth_point, thisPart.Points(triangle + 1)))
                Next
            Next
            ' The cross product sum is twice the signed area, hence the division by 2; the
            ' absolute value is taken only after all rings are added.
            Return Math.Abs(polyarea * lngfactor * latfactor / 2)
        End Function


        ''' <summary>
        ''' Area weighted centroid across all rings: each edge's cross term weights the sum of its
        ''' end coordinates, and the totals are divided by 6 times the signed area.
        ''' </summary>
        Public Function Centroid() As MapPoint
            Dim asum As Double = 0
            Dim xsum As Double = 0
            Dim ysum As Double = 0
            Dim thisplusone As Integer = 0
            For Each thisPart As MapPoints In Parts.Part
                For thiscount As Integer = 0 To thisPart.Count(ClosePoly) - 1
                    thisplusone = (thiscount + 1) Mod thisPart.Count(ClosePoly)
                    ' asum holds this edge's cross term here, but is reused after the loop as the
                    ' reciprocal scale factor.
                    asum = thisPart.Points(thiscount).X * thisPart.Points(thisplusone).Y - thisPart.Points(thisplusone).X * thisPart.Points(thiscount).Y
                    xsum += (thisPart.Points(thiscount).X + thisPart.Points(thisplusone).X) * asum
                    ysum += (thisPart.Points(thiscount).Y + thisPart.Points(thisplusone).Y) * asum
                Next
            Next
            ' For the unit square, xsum and ysum both reach 3 and AreaSigned is 1, so both are
            ' multiplied by 1/6 to give (0.5, 0.5).
            asum = 1 / (AreaSigned() * 6)
            xsum *= asum
            ysum *= asum
            Return New MapPoint(xsum, ysum)
        End Function

        ''' <summary>
        ''' Returns a new polygon whose rings all have the requested clockwiseness: matching rings
        ''' go through the MapPoints(MapPoints) constructor, others through Declockwise. Ring count
        ''' and order match Me.
        ''' </summary>
        Public Function ForceClockness(Optional ByVal clockwiseness As Boolean = True) As MapPoly
            Dim returnpoly As New MapPoly
            returnpoly.Name = Name
            ReDim returnpoly.Parts.Part(Parts.Part.Length - 1)
            For cnt As Integer = 0 To Parts.Part.Length - 1
                ' Each ring is judged separately, so an outer ring and its holes all end up with
                ' the same winding.
                If Parts.Part(cnt).clockwiseness = clockwiseness Then
                    returnpoly.Parts.Part(cnt) = New MapPoints(Parts.Part(cnt))
                Else
                    returnpoly.Parts.Part(cnt) = Parts.Part(cnt).Declockwise
                End If
            Next
            Return returnpoly
        End Function

        ''' <summary>
        ''' Buffers every edge segment with the given miles distance, unions those shapes one by
        ''' one, then unions the result with Me so the interior is kept as well as the band round
        ''' the edges.
        ''' </summary>
        Public Function Buffer(ByVal BufferAsMiles As Double, Optional ByVal Circle As Boolean = False) As MapPoly

            Dim thispoly As MapPoly = Nothing
            ' The Circle flag is passed unchanged to MapLineSegment.Buffer for every segment.
            For Each thisLine As MapLineSegment In Parts.ToLineSegments(ClosePoly)
                If thispoly Is Nothing Then
                    thispoly = thisLine.Buffer(BufferAsMiles, Circle)
                Else
                    thispoly = thispoly.Union(thisLine.Buffer(BufferAsMiles, Circle))
                End If
            Next
            ' If there were no segments, thispoly stays Nothing and Union(Nothing) just merges
            ' Me's own rings.
            Return Union(thispoly)

        End Function

        ''' <summary>
        ''' Two polygons count as alike when their areas are exactly equal as doubles and their
        ''' centroids pass MapPoint.Equals; ring order and vertex count are not compared.
        ''' </summary>
        Public Function LikePoly(ByVal a As MapPoly) As Boolean
            If Area() <> a.Area() Then Return False
            If Not Centroid.Equals(a.Centroid) Then Return False
            Return True
        End Function

#End Region

#Region "Shared Functions RandPoly DirArea and CreateRandomPoly"

        ''' <summary>
        ''' Makes Parts random rings of Sides points inside the DrawingArea's width and height: each
        ''' ring starts from a random open line of Sides - 1 points, then one last point is drawn
        ''' until the ring is no longer Complex.
        ''' </summary>
        Public Shared Function RandPoly(ByVal Sides As Integer, ByRef DrawingArea As PictureBox, Optional ByVal Parts As Integer = 1) As MapPoly

            ' Starts with one empty ring, which is overwritten when the first finished ring is
            ' stored at index 0.
            Dim newPoly As New MapPoly(New MapParts(New MapPoints))
            Dim cnt As Integer = 0
            Do While cnt < Parts
' Target of the GoTo below; jumping here throws away the current attempt and starts a fresh line,
' which is the only way out when the last point cannot make the ring simple.
NewAttempt:
                Dim tempPoly As New MapPoly(New MapParts(New MapPoints))
                ' Start from a random line.
                Dim NewLine As MapLine = MapLine.RandLine(Sides - 1, DrawingArea, 1)
                ' The random line's point array is taken over as this ring's points.
                tempPoly.Parts.Part(0).Points = NewLine.Parts.Part(0).Points
                ' Grows the array by one slot for the closing point chosen in the loop below.
                ReDim Preserve tempPoly.Parts.Part(0).Points(Sides - 1)
                Dim count As Integer = 0
                Do
                    ' See if the polygon is simple. If it's not complex,
                    ' we are done.
                    tempPoly.Parts.Part(0).Points(Sides - 1) _
                    = New MapPoint( _
                    Rnd() * DrawingArea.Width, _
                    Rnd() * DrawingArea.Height)

                    ' At most 10 positions are tried for the last point before the whole ring is
                    ' rebuilt from a new line.
                    count = count + 1
                    ' Too many tries, start over with a new shape.
                    If count > 10 Then GoTo NewAttempt
                Loop While tempPoly.Complex
                ' Grows the ring array to cnt + 1 slots while keeping the rings already made.
                ReDim Preserve newPoly.Parts.Part(cnt)
                newPoly.Parts.Part(cnt) = tempPoly.Parts.Part(0)
                cnt += 1
            Loop
            Return newPoly

        End Function

#End Region

#Region "Union Functions Union Intersection and Difference"

        ''' <summary>
        ''' Passing Nothing makes Union merge only Me's own rings with one another.
        ''' </summary>
        Function UnionAllParts() As MapPoly
            Return Union(Nothing)
        End Function

        ''' <summary>
        ''' Pools Me's rings with poly's rings, then merges rings pairwise. A ring that overlaps or
        ''' lies inside a later ring is folded into that later slot and marked IsConnected, so the
        ''' later slot carries the combined outline forward to further comparisons.
        ''' </summary>
        Function Union(ByVal poly As MapPoly) As MapPoly
            Dim returnPoly As New MapPoly(New MapParts(Parts, Name))
            returnPoly.Name = Name
            ' iLimit first marks where poly's rings start in the pooled array.
            Dim iLimit As Integer = returnPoly.Parts.Count
            If Not poly Is Nothing Then
                ' poly's rings are appended by reference after Me's rings.
                ReDim Preserve returnPoly.Parts.Part(iLimit + poly.Parts.Count - 1)
                For i As Integer = 0 To poly.Parts.Count - 1
                    returnPoly.Parts.Part(iLimit + i) = poly.Parts.Part(i)
                Next
            End If
            iLimit = returnPoly.Parts.Count
            ' Boolean arrays start False; IsConnected(i) becomes True once ring i has been
            ' absorbed into a later ring.
            Dim IsConnected(iLimit - 1) As Boolean
            For i As Integer = 0 To iLimit - 2
                IsConnected(i) = False
            Next
            Dim itable As New cItables
            ' IsConnected is only ever set for indices up to iLimit - 2, so the last pooled ring
            ' always survives to the output.
            For i1 As Integer = 0 To iLimit - 2
                For i2 As Integer = i1 + 1 To iLimit - 1
                    ' Once i1 has been folded into a later ring there is nothing left to merge, so
                    ' its remaining comparisons are skipped.
                    If IsConnected(i1) Then
                        Exit For
                    End If
                    ' Both ring flags are left False, so neither orientation is flipped; that
                    ' choice is what makes the walk trace the joint outline.
                    itable.builditable(returnPoly.Parts.Part(i1), returnPoly.Parts.Part(i2))
                    If Not itable.empty Then
                        ' The walk may return several rings, such as the outline plus enclosed
                        ' gaps; only the outer one replaces ring i2. With square A from 0 to 2
                        ' overlapping square B from 1 to 3, slot 1 becomes the merged outline and
                        ' slot 0 is marked absorbed.
                        returnPoly.Parts.Part(i2) = itable.WalkEdges().FindOuterPart
                        IsConnected(i1) = True
                    ElseIf returnPoly.Parts.Part(i2).IsPointIn(returnPoly.Parts.Part(i1).Points(0)) Then
                        ' test to see if part i1 is contained in part i2.
                        ' if is is then the points i1 can be eliminated and
                        ' tested with teh next part.
                        IsConnected(i1) = True
                    ElseIf returnPoly.Parts.Part(i1).IsPointIn(returnPoly.Parts.Part(i2).Points(0)) Then
                        ' test to see if part i2 is contained in part i1
                        ' if it is then the points i2 becomes the points i1 can be
                        ' eliminated and re-tested with teh next part.
                        returnPoly.Parts.Part(i2) = returnPoly.Parts.Part(i1)
                        IsConnected(i1) = True
                    End If
                Next
            Next
            ' Compacts the survivors to the front of the array in their original order.
            Dim thisPart As Integer = 0
            For n As Integer = 0 To iLimit - 1
                If Not IsConnected(n) Then
                    returnPoly.Parts.Part(thisPart) = returnPoly.Parts.Part(n)
                    thisPart += 1
                End If
            Next
            ' Trims the array to the survivors; since the last pooled ring is never marked, at
            ' least one ring remains whenever there was any input.
            ReDim Preserve returnPoly.Parts.Part(thisPart - 1)
            If returnPoly.Parts.Part Is Nothing Then
                Return Nothing
            Else
                Return returnPoly
            End If
        End Function


        ''' <summary>
        ''' Collects the overlap of every pair of rings: crossing pairs are traced with both
        ''' orientation flags flipped, and pairs without crossings fall back to a single-point
        ''' containment test.
        ''' </summary>
        Public Function Intersection(ByVal poly As MapPoly) As MapPoly
            Dim thisPoly As New MapPoly
            thisPoly.Name = Name
            Dim itable As New cItables
            For Each myPart As MapPoints In Parts.Part
                For Each theirPart As MapPoints In poly.Parts.Part
                    ' Flipping both flags changes the side that getdirection picks at each
                    ' crossing, which is what separates this from Union and Difference.
                    itable.builditable(myPart, theirPart, True, True)
                    If Not itable.empty Then
                        Dim walkedPoly As MapPoly = itable.WalkEdges()
                        For Each newPart As MapPoints In walkedPoly.Parts.Part
                            thisPoly.Parts.Add(newPart)
                        Next
                    ElseIf myPart.IsPointIn(theirPart.Points(0)) Then
                        ' With no edge crossings, one vertex inside the other ring means the whole
                        ' ring is inside, so the inner ring is the overlap.
                        thisPoly.Parts.Add(theirPart)
                    ElseIf theirPart.IsPointIn(myPart.Points(0)) Then
                        ' Rings that neither cross nor contain each other's first point add
                        ' nothing.
                        thisPoly.Parts.Add(myPart)
                    End If
                Next
            Next
            ' Returns Nothing rather than an empty shape when no ring overlapped.
            If thisPoly.Parts.Part Is Nothing Then
                Return Nothing
            End If
            Return thisPoly
        End Function

        ''' <summary>
        ''' Keeps the parts of Me outside poly, pair by pair: crossing pairs are walked with only
        ''' Me's ring orientation flipped, and non-crossing pairs keep Me's ring unless poly's ring
        ''' encloses it.
        ''' </summary>
        Public Function Difference(ByVal poly As MapPoly) As MapPoly
            Dim thisPoly As New MapPoly
            thisPoly.Name = Name
            Dim itable As New cItables
            For Each myPart As MapPoints In Parts.Part
                For Each theirPart As MapPoints In poly.Parts.Part
                    ' Flipping only the first ring's flag steers the walk along the outside of the
                    ' second ring.
                    itable.builditable(myPart, theirPart, True, False)
                    If Not itable.empty Then
                        Dim walkedPoly As MapPoly = itable.WalkEdges()
                        For Each newPart As MapPoints In walkedPoly.Parts.Part
                            thisPoly.Parts.Add(newPart)
                        Next
                    ElseIf myPart.IsPointIn(theirPart.Points(0)) Then
                        ' poly's ring lies inside Me's ring here, so Me's ring is kept whole.
                        thisPoly.Parts.Add(myPart)
                    Else
                        ' If poly's ring encloses Me's first vertex, Me's ring lies wholly inside
                        ' it and is dropped; otherwise the two are disjoint and Me's ring is kept.
                        If Not theirPart.IsPointIn(myPart.Points(0)) Then
                            thisPoly.Parts.Add(myPart)
                        End If
                    End If
                Next
            Next
            If thisPoly.Parts.Part Is Nothing Then
                Return Nothing
            End If
            Return thisPoly
        End Function

        ''' <summary>
        ''' Picks the ring that encloses the others by moving the candidate to ring i whenever ring
        ''' i contains the current candidate's first vertex. For rings [hole, outer], ring 1
        ''' contains the hole's first point, so the outer ring is returned.
        ''' </summary>
        Private Function FindOuterPart() As MapPoints
            If Parts.Part.Length = 0 Then Return Nothing
            Dim ipart As Integer = 0
            For i As Integer = 0 To Parts.Part.Length - 1
                ' The candidate index can change mid-loop, so later rings are tested against the
                ' newest candidate's first point.
                If Parts.Part(i).IsPointIn(Parts.Part(ipart).Points(0)) Then
                    ipart = i
                End If
            Next
            Return Parts.Part(ipart)
        End Function

#End Region

#Region "Transform, Interpolate and Partition"

        ''' <summary>
        ''' Works on a copy made through the copy constructor and applies TransformMe to it, so Me
        ''' is not the object transformed.
        ''' </summary>
        Public Function Transform(ByVal T As Transforms) As MapPoly
            Dim newpoly As New MapPoly(Me)
            newpoly.TransformMe(T)
            Return newpoly
        End Function

        ''' <summary>
        ''' Returns one cell per site, in the same order as pts and named after each site: each cell
        ''' starts as a copy of the boundary and is cut by the perpendicular bisector with every
        ''' other distinct site, keeping the side that holds its own site.
        ''' </summary>
        Public Shared Function Voronoi(ByVal pts() As MapPoint, ByVal boundary As MapPoly) As MapPoly()
            Dim a(pts.Length - 1) As MapPoly
            Dim segment1 As Integer
            Dim segment2 As Integer
            Dim ix1 As Double
            Dim iy1 As Double
            Dim ix2 As Double
            Dim iy2 As Double
            For n As Integer = 0 To pts.Length - 1
                a(n) = New MapPoly(boundary)
                a(n).Name = pts(n).Name
                ' Each site must lie inside the boundary, otherwise an exception naming its index
                ' is thrown.
                If Not a(n).IsPointIn(pts(n)) Then
                    Throw New System.Exception("The " & n & "th point is not within the boundary!")
                End If
                ' Cut.
                For i As Integer = 0 To pts.Length - 1
                    ' Skips the site itself and any duplicate of it, since equal points have no
                    ' bisector.
                    If n <> i AndAlso Not pts(n).Equals(pts(i)) Then
                        ' (x0, y0) is the midpoint of the two sites and lies on the bisector.
                        Dim x0 As Double = (pts(n).X + pts(i).X) / 2
                        Dim y0 As Double = (pts(n).Y + pts(i).Y) / 2
                        ' (dx, dy) is the vector between the sites turned a quarter turn, which
                        ' gives the bisector's direction.
                        Dim dx As Double = pts(i).Y - pts(n).Y
                        Dim dy As Double = pts(n).X - pts(i).X

                        Dim num_intersections As Integer = 0
                        Dim s As Double
                        Dim x1 As Double
                        Dim y1 As Double
                        Dim x2 As Double
                        Dim y2 As Double
                        ' Only the first ring of the current cell is cut; any other rings in the
                        ' boundary take no part.
                        For j As Integer = 0 To a(n).Parts.Part(0).Count(False) - 1
                            x1 = a(n).Parts.Part(0).Points(j).X
                            y1 = a(n).Parts.Part(0).Points(j).Y
                            x2 = a(n).Parts.Part(0).Points((j + 1) Mod a(n).Parts.Part(0).Count(False)).X
                            y2 = a(n).Parts.Part(0).Points((j + 1) Mod a(n).Parts.Part(0).Count(False)).Y
                            ' Edges parallel to the bisector cannot give a single crossing point
                            ' and are skipped.
                            If dx * (y2 - y1) = dy * (x2 - x1) Then Continue For
                            ' A zero dx means the sites share a Y, so the bisector is the vertical
                            ' line x = x0. For sites (0,0) and (2,0) and an edge from (0,-1) to
                            ' (3,-1), s = (1 - 0) / 3 = 1/3, giving the point (1,-1).
                            If dx = 0 Then
                                s = (x0 - x1) / (x2 - x1)
                            Else
                                s = (y0 - y1 + (dy * (x1 - x0) / dx)) / ((-(dy * (x2 - x1) / dx)) + (y2 - y1))
                            End If
                            ' The range excludes s = 0 but keeps s = 1, so a crossing exactly at a
                            ' vertex is found once, as the end of the earlier edge.
                            If s > 0 And s <= 1 Then
                                If num_intersections = 0 Then
                                    segment1 = j
                                    ix1 = x1 + (x2 - x1) * s
                                    iy1 = y1 + (y2 - y1) * s
                                    num_intersections = 1
                                Else
                                    ' This is the second intersection we've found.
                                    segment2 = j
                                    ix2 = x1 + (x2 - x1) * s
                                    iy2 = y1 + (y2 - y1) * s
                                    num_intersections = 2
                                    Exit For
                                End If
                            End If
                        Next j
                        ' With fewer than two crossings the bisector misses the cell and the cell
                        ' is kept as it is.
                        If num_intersections = 2 Then
                            ' Create the resulting polygon.
                            Dim new_poly As New MapPoly
                            new_poly.Name = a(n).Name
                            new_poly.Parts.Part = New MapPoints(0) {}
                            new_poly.Parts.Part(0) = New MapPoints
                            ' Sized for vertices 0..segment1, the two crossing points and the
                            ' vertices after segment2. With 4 vertices, segment1 = 0 and segment2
                            ' = 2 this gives 4 slots: vertex 0, ix1, ix2, vertex 3.
                            ReDim new_poly.Parts.Part(0).Points(segment1 + 1 + _
                                a(n).Parts.Part(0).Points.Length - segment2)
                            ' Copy in the first part.
                            For m As Integer = 0 To segment1
                                new_poly.Parts.Part(0).Points(m) = a(n).Parts.Part(0).Points(m)
                            Next m
                            ' k continues after the copied run so the two crossing points and the
                            ' tail follow without gaps.
                            Dim k As Integer = segment1 + 1
                            new_poly.Parts.Part(0).Points(k) = New MapPoint(ix1, iy1)
                            k += 1
                            new_poly.Parts.Part(0).Points(k) = New MapPoint(ix2, iy2)
                            k += 1
                            For m As Integer = segment2 + 1 To a(n).Parts.Part(0).Points.Length - 1
                                new_poly.Parts.Part(0).Points(k) = a(n).Parts.Part(0).Points(m)
                                k += 1
                            Next m
                            ' The first piece is checked against the site; if the site is not
                            ' inside, the cell is rebuilt as the other piece: ix2, ix1, then
                            ' vertices segment1+1 to segment2. The square example then gives ix2,
                            ' ix1, vertex 1, vertex 2.
                            If Not new_poly.IsPointIn(pts(n)) Then
                                ' We cut out the wrong piece. Reverse.
                                ReDim new_poly.Parts.Part(0).Points(segment2 - segment1 + 1)
                                k = 0
                                new_poly.Parts.Part(0).Points(k) = New MapPoint(ix2, iy2)
                                k += 1
                                new_poly.Parts.Part(0).Points(k) = New MapPoint(ix1, iy1)
                                k += 1
                                For m As Integer = segment1 + 1 To segment2
                                    new_poly.Parts.Part(0).Points(k) = a(n).Parts.Part(0).Points(m)
                                    k += 1
                                Next m
                            End If
                            ' Later cuts for this site work on the already reduced cell, so each
                            ' cell shrinks step by step.
                            a(n) = new_poly
                        End If
                    End If
                Next i
            Next n
            Return a
        End Function

        ''' <summary>
        ''' Splits the polygon into grid cells of side 1/60, keeping each cell's overlap with Me; a
        ''' cell whose overlap has several rings adds one MapPoly per ring to the list.
        ''' </summary>
        Public Function Partition() As ArrayList

            Partition = New ArrayList
            ' Extent is given Nothing, the same argument the other extent lookups in this class
            ' use.
            Dim gridExtent As MapRect = Extent(Nothing)

            'Grab the Grid Extent
            Dim x0 As Double = Math.Floor(gridExtent.Left * 60) / 60
            ' Snaps the left and right bounds outward to the 1/60 grid; Left 0.01 and Right 0.05
            ' give Floor(0.6) = 0 and Ceiling(3) = 3, so x0 = 0 and NumX = 3.
            Dim NumX As Integer = Math.Ceiling(gridExtent.Right * 60) - Math.Floor(gridExtent.Left * 60)
            Dim y0 As Double = Math.Floor(gridExtent.Top * 60) / 60
            ' Rows count down from y0, taken from Top; Top 1.01 and Bottom 0.98 give y0 = 1 and
            ' NumY = 61 - 58 = 3.
            Dim NumY As Integer = Math.Ceiling(gridExtent.Top * 60) - Math.Floor(gridExtent.Bottom * 60)

            'Break polygon into a set of grid faces. If a face intersects the 
            'polygon then I need to include the grid as a subpoly in the polyparts object.
            Dim ptUL As MapPoint
            Dim ptUR As MapPoint
            Dim ptLR As MapPoint
            Dim ptLL As MapPoint
            Dim newpts As MapPoints
            Dim newpoly As MapPoly
            Dim Intersected As MapPoly

            For x As Integer = 0 To NumX - 1
                For y As Integer = 0 To NumY - 1

                    ' For x = 1 and y = 2 with x0 = 0 and y0 = 1, the corners span X from 1/60 to
                    ' 2/60 and Y from 1 - 2/60 to 1 - 1/60.
                    ptUL = New MapPoint((x0 + x / 60), (y0 - (y / 60)))
                    ptUR = New MapPoint((ptUL.X + 1 / 60), ptUL.Y)
                    ptLR = New MapPoint(ptUR.X, (ptUL.Y + 1 / 60))
                    ptLL = New MapPoint(ptUL.X, ptLR.Y)

                    newpts = New MapPoints
                    newpts.Add(ptUL)
                    newpts.Add(ptUR)
                    newpts.Add(ptLR)
                    newpts.Add(ptLL)
                    newpoly = New MapPoly
                    newpoly.Parts.Add(newpts)
                    ' Calls Intersection on the cell with Me as the argument, so the cell's ring
                    ' comes first in each ring pair.
                    Intersected = newpoly.Intersection(Me)
                    If Not Intersected Is Nothing AndAlso Not Intersected.Parts.Part Is Nothing Then
                        ' Splitting multi-ring results keeps each list entry to one ring, except
                        ' that a single-ring result is added as the MapPoly Intersection returned.
                        If Intersected.Parts.Count > 1 Then
                            For ThisPart As Integer = 0 To Intersected.Parts.Count - 1
                                Partition.Add(New MapPoly(New MapParts(Intersected.Parts.Part(ThisPart))))
                            Next
                        ElseIf Intersected.Parts.Count = 1 Then
                            Partition.Add(Intersected)
                        End If
                    End If
                Next
            Next
        End Function


        ''' <summary>
        ''' Same grid partition as Partition() but with a caller chosen cell side; interval must be
        ''' non-zero since it divides every bound.
        ''' </summary>
        Public Function Partition(ByVal interval As Double) As ArrayList

            Partition = New ArrayList

            Dim gridExtent As MapRect = Extent(Nothing)

            'Grab the Grid Extent
            Dim x0 As Double = Math.Floor(gridExtent.Left / interval) * interval
            ' With interval 0.5, Left 0.2 and Right 1.1 the bounds snap to 0 and 1.5, so x0 = 0
            ' and NumX = Ceiling(2.2) - Floor(0.4) = 3.
            Dim NumX As Integer = Math.Ceiling(gridExtent.Right / interval) - Math.Floor(gridExtent.Left / interval)
            Dim y0 As Double = Math.Floor(gridExtent.Top / interval) * interval
            Dim NumY As Integer = Math.Ceiling(gridExtent.Top / interval) - Math.Floor(gridExtent.Bottom / interval)

            'Break polygon into a set of grid faces. If a face intersects the 
            'polygon then I need to include the grid as a subpoly in the polyparts object.
            Dim ptUL As MapPoint
            Dim ptUR As MapPoint
            Dim ptLR As MapPoint
            Dim ptLL As MapPoint
            Dim newpts As MapPoints
            Dim newpoly As MapPoly
            Dim Intersected As MapPoly

            For x As Integer = 0 To NumX - 1
                For y As Integer = 0 To NumY - 1

                    ' Cell y covers Y from y0 - y * interval up to y0 - (y - 1) * interval, so row
                    ' 0 starts at the snapped top and extends one interval above it.
                    ptUL = New MapPoint((x0 + x * interval), (y0 - y * interval))
                    ptUR = New MapPoint((ptUL.X + interval), ptUL.Y)
                    ptLR = New MapPoint(ptUR.X, (ptUL.Y + interval))
                    ptLL = New MapPoint(ptUL.X, ptLR.Y)

                    newpts = New MapPoints
                    newpts.Add(ptUL)
                    newpts.Add(ptUR)
                    newpts.Add(ptLR)
                    newpts.Add(ptLL)
                    newpoly = New MapPoly
                    newpoly.Parts.Add(newpts)
                    Intersected = newpoly.Intersection(Me)
                    If Not Intersected Is Nothing AndAlso Not Intersected.Parts.Part Is Nothing Then
                        If Intersected.Parts.Count > 1 Then
                            For ThisPart As Integer = 0 To Intersected.Parts.Count - 1
                                Partition.Add(New MapPoly(New MapParts(Intersected.Parts.Part(ThisPart))))
                            Next
                        ElseIf Intersected.Parts.Count = 1 Then
                            Partition.Add(Intersected)
                        End If
                    End If
                Next
            Next

        End Function

#End Region

#Region "Best fit rectangle and Best fit circle plus associated functions"

        ''' <summary>
        ''' Finds the smallest area rectangle round the convex hull of the first ring by trying each
        ''' hull edge as a side direction, projecting every hull vertex onto that edge's axes, and
        ''' keeping the direction with the least box area.
        ''' </summary>
        Public Function BestFitRect() As MapPoly
            Dim cos_a As Double
            Dim sin_a As Double
            Dim boxArea As Double
            Dim xmin As Double
            Dim xmax As Double
            Dim x As Double
            Dim ymin As Double
            Dim ymax As Double
            Dim y As Double
            Dim best_area As Double

            Dim best_xmin As Double
            Dim best_xmax As Double
            Dim best_ymin As Double
            Dim best_ymax As Double

            Dim best_cos_a As Double
            Dim best_sin_a As Double

            ' Find the convex hull.
            Dim poly As MapPoly = Me.Parts.Part(0).ConvexHull

            ' Find the minimum area box enclosing the convex hull.
            For side_num As Integer = 0 To poly.Parts.Part(0).Points.Length - 1
                ' Get a vector parallel to this side.
                Dim dx As Double = poly.Parts.Part(0).Points(side_num).DistanceTo(poly.Parts.Part(0).Points((side_num + 1) Mod poly.Parts.Part(0).Points.Length))

                ' Divide by the side's length to get a unit vector along it.
                cos_a = (poly.Parts.Part(0).Points(side_num).X - poly.Parts.Part(0).Points((side_num + 1) Mod poly.Parts.Part(0).Points.Length).X) / dx
                ' (cos_a, sin_a) is the unit vector from the next vertex back to this one;
                ' zero-length hull edges would make dx zero.
                sin_a = (poly.Parts.Part(0).Points(side_num).Y - poly.Parts.Part(0).Points((side_num + 1) Mod poly.Parts.Part(0).Points.Length).Y) / dx
                ' Find the limits in the directions parallel and perpendicular
                ' to this side.
                For pt_num As Integer = 0 To poly.Parts.Part(0).Points.Length - 1
                    ' Projects onto the edge direction and its perpendicular, so the min and max
                    ' of x and y bound the hull in the rotated frame.
                    x = poly.Parts.Part(0).Points(pt_num).X * cos_a + poly.Parts.Part(0).Points(pt_num).Y * sin_a
                    y = poly.Parts.Part(0).Points(pt_num).X * -sin_a + poly.Parts.Part(0).Points(pt_num).Y * cos_a
                    If pt_num = 0 Then
                        xmax = x
                        xmin = x
                        ymax = y
                        ymin = y
                    Else
                        If x < xmin Then xmin = x
                        If x > xmax Then xmax = x
                        If y < ymin Then ymin = y
                        If y > ymax Then ymax = y
                    End If
                Next pt_num

                ' See if this is the smallest area so far.
                boxArea = (xmin - xmax) * (ymin - ymax)
                ' Both factors of boxArea are negative or zero, so the product is the box area;
                ' the first side always seeds the best values.
                If (side_num = 0) OrElse (boxArea < best_area) Then
                    best_area = boxArea
                    best_xmin = xmin
                    best_xmax = xmax
                    best_ymin = ymin
                    best_ymax = ymax

                    best_cos_a = cos_a
                    best_sin_a = sin_a
                End If
            Next side_num
            ' The result is a new single-ring MapPoly with four corners.
            Dim newpoly As New MapPoly
            newpoly.Parts = New MapParts
            newpoly.Parts.Part = New MapPoints(0) {}
            newpoly.Parts.Part(0) = New MapPoints
            newpoly.Parts.Part(0).Points = New MapPoint(3) {}

            'Rotate the corners back. The rotation matrix is ( cos(x) -sin(x) )
            '                                                 ( sin(x)  cos(x) )
            newpoly.Parts.Part(0).Points(0) = New MapPoint(best_cos_a * best_xmin - best_sin_a * best_ymin, best_sin_a * best_xmin + best_cos_a * best_ymin)
            ' Corners are placed in ring order (xmin,ymin), (xmax,ymin), (xmax,ymax), (xmin,ymax),
            ' which is why index 3 is filled before index 2.
            newpoly.Parts.Part(0).Points(1) = New MapPoint(best_cos_a * best_xmax - best_sin_a * best_ymin, best_sin_a * best_xmax + best_cos_a * best_ymin)
            newpoly.Parts.Part(0).Points(3) = New MapPoint(best_cos_a * best_xmin - best_sin_a * best_ymax, best_sin_a * best_xmin + best_cos_a * best_ymax)
            newpoly.Parts.Part(0).Points(2) = New MapPoint(best_cos_a * best_xmax - best_sin_a * best_ymax, best_sin_a * best_xmax + best_cos_a * best_ymax)

            ' The rectangle carries no name, pen or brush from Me.
            Return newpoly

        End Function

        ''' <summary>
        ''' Approximates the smallest enclosing circle in one pass: start from a circle across the
        ''' wider pair of extreme points, then grow and shift it for each point found outside. The
        ''' radius is in miles and the center in coordinate units.
        ''' </summary>
        Public Function BestFitCircle() As MapCircle

            Dim center As New MapPoint
            Dim r As Double
            Dim dx As Double
            Dim dy As Double
            Dim o As Double
            Dim radius As Double = 0
            Dim minXPoint As MapPoint = Nothing
            Dim maxXPoint As MapPoint = Nothing
            Dim minYPoint As MapPoint = Nothing
            Dim maxYPoint As MapPoint = Nothing

            ' Find the outermost points in each direction.
            For polynum As Integer = 0 To Parts.Part.Length - 1
                ' Scans every vertex of every ring, keeping references to the extreme points
                ' rather than their coordinates.
                For pt As Integer = 0 To Parts.Part(polynum).Points.Length - 1
                    If minXPoint Is Nothing Then
                        minXPoint = Parts.Part(polynum).Points(pt)
                        maxXPoint = Parts.Part(polynum).Points(pt)
                        minYPoint = Parts.Part(polynum).Points(pt)
                        maxYPoint = Parts.Part(polynum).Points(pt)
                    Else
                        If minXPoint.X > Parts.Part(polynum).Points(pt).X Then minXPoint = Parts.Part(polynum).Points(pt)
                        If minYPoint.Y > Parts.Part(polynum).Points(pt).Y Then minYPoint = Parts.Part(polynum).Points(pt)
                        If maxXPoint.X < Parts.Part(polynum).Points(pt).X Then maxXPoint = Parts.Part(polynum).Points(pt)
                        If maxYPoint.Y < Parts.Part(polynum).Points(pt).Y Then maxYPoint = Parts.Part(polynum).Points(pt)
                    End If
                Next
            Next

            ' No vertices at all: the method returns Nothing.
            If minXPoint Is Nothing Then
                center = Nothing
                radius = 0
                Return Nothing
            End If

            ' All extremes equal means every vertex is the same point, which also returns Nothing
            ' rather than a zero-radius circle.
            If minXPoint.Equals(maxXPoint) And minYPoint.Equals(maxYPoint) Then
                center = New MapPoint(minXPoint)
                radius = 0
                Return Nothing
            End If

            ' Start with the circle across the wider pair of outermost points.
            dx = minXPoint.DistanceToInMiles(maxXPoint)
            dy = minYPoint.DistanceToInMiles(maxYPoint)
            ' The pair that lies farther apart in miles sets the starting diameter, and its
            ' midpoint sets the center.
            If dx > dy Then
                radius = dx / 2
                center = New MapPoint((minXPoint.X + maxXPoint.X) / 2, (minXPoint.Y + maxXPoint.Y) / 2)
            Else
                radius = dy / 2
                center = New MapPoint((minYPoint.X + maxYPoint.X) / 2, (minYPoint.Y + maxYPoint.Y) / 2)
            End If

            ' Enlarge the circle for each point that lies outside it.
            For polynum As Integer = 0 To Parts.Part.Length - 1
                For pt As Integer = 0 To Parts.Part(polynum).Points.Length - 1
                    r = Parts.Part(polynum).Points(pt).DistanceToInMiles(center)
                    ' r and radius are both measured with DistanceToInMiles, so the comparison is
                    ' in miles.
                    If r > radius Then
                        ' This point is outside the circle.
                        ' Move away from the point to enclose it.
                        dx = (Parts.Part(polynum).Points(pt).X - center.X) / r
                        dy = (Parts.Part(polynum).Points(pt).Y - center.Y) / r
                        ' o is half the amount by which the point lies outside; for radius 10 and
                        ' r 14, o = 2 and the new radius is (10 + 14) / 2 = 12.
                        o = (r - radius) / 2
                        center.X += dx * o
                        center.Y += dy * o
                        ' Growing the radius to the mean of old radius and r keeps the old
                        ' circle's far side on the new circle while reaching the new point.
                        radius = (radius + r) / 2
                    End If
                Next
            Next

            Return New MapCircle(center, radius)

        End Function

        ''' <summary>
        ''' Incremental enclosing circle: each vertex found outside the current circle triggers a
        ''' rebuild from that vertex and every earlier vertex, and an earlier vertex still outside
        ''' triggers a three-point circle. Earlier means before the current position in ring order,
        ''' so later rings see the circles built from all prior rings.
        ''' </summary>
        Public Function BestFitCircleExact() As MapCircle

            Dim FirstCircleCenter As MapPoint = Nothing
            Dim FirstCircleCenterSetCount As Integer = 0
            Dim FirstCircleRadius As Double = 0.0

            For PolyNum As Integer = 0 To Parts.Part.Length - 1
                For ConvexHullPointsNum As Integer = 0 To Parts.Part(PolyNum).Points.Length - 1

                    ' The first vertex gives a center with radius 0; the second gives the circle
                    ' with the two as its diameter.
                    If FirstCircleCenterSetCount = 0 Then
                        'first point is poly0,point0
                        FirstCircleCenter = New MapPoint(Parts.Part(PolyNum).Points(ConvexHullPointsNum))
                        FirstCircleCenterSetCount += 1
                    ElseIf FirstCircleCenterSetCount = 1 Then
                        'second point creates a circle through the first point
                        FirstCircleCenter = New MapPoint( _
                          (FirstCircleCenter.X + Parts.Part(PolyNum).Points(ConvexHullPointsNum).X) / 2.0, _
                          (FirstCircleCenter.Y + Parts.Part(PolyNum).Points(ConvexHullPointsNum).Y) / 2.0)
                        ' The radius is the miles distance from the midpoint to the second point,
                        ' half of the pair's distance.
                        FirstCircleRadius = FirstCircleCenter.DistanceToInMiles(Parts.Part(PolyNum).Points(ConvexHullPointsNum))
                        FirstCircleCenterSetCount += 1
                    Else
                        ' Vertices already inside the circle in miles need no change.
                        Dim distance As Double = FirstCircleCenter.DistanceToInMiles(Parts.Part(PolyNum).Points(ConvexHullPointsNum))
                        If distance > FirstCircleRadius Then
                            ' This first circle isn't valid. Enlarge it.
                            Dim newPoint As MapPoint = Parts.Part(PolyNum).Points(ConvexHullPointsNum)
                            ' pairStarted marks whether the circle for the outside point has been
                            ' seeded from an earlier vertex yet.
                            Dim pairStarted As Integer = 0
                            Dim ip As Integer
                            Dim jp As Integer
                            For ip = 0 To Parts.Part.Length - 1
                                For jp = 0 To Parts.Part(ip).Points.Length - 1

                                    ' Stops the inner scan on reaching the outside point itself,
                                    ' so only earlier vertices are used to rebuild.
                                    If PolyNum = ip And ConvexHullPointsNum = jp Then
                                        'begun to repeat itself
                                        Exit For
                                    End If

                                    ' The first earlier vertex starts the rebuilt circle as a
                                    ' diameter with the outside point.
                                    If pairStarted = 0 Then
                                        FirstCircleCenter.X = (newPoint.X + Parts.Part(ip).Points(jp).X) / 2.0
                                        FirstCircleCenter.Y = (newPoint.Y + Parts.Part(ip).Points(jp).Y) / 2.0
                                        FirstCircleRadius = newPoint.DistanceToInMiles(Parts.Part(ip).Points(jp)) / 2.0
                                        pairStarted = 1
                                    Else
                                        distance = FirstCircleCenter.DistanceToInMiles(Parts.Part(ip).Points(jp))
                                        ' An earlier vertex still outside forces a new diameter
                                        ' circle through it and the outside point, followed by the
                                        ' third-point check below.
                                        If distance > FirstCircleRadius Then
                                            Dim new_point2 As MapPoint = Parts.Part(ip).Points(jp)
                                            ' Use the circle through the new point and this one.
                                            FirstCircleCenter.X = (newPoint.X + new_point2.X) / 2.0
                                            FirstCircleCenter.Y = (newPoint.Y + new_point2.Y) / 2.0
                                            FirstCircleRadius = newPoint.DistanceToInMiles(new_point2) / 2.0
                                            ' See if we can enlarge this to include the third point.
                                            Dim qp As Integer
                                            For qp = 0 To Parts.Part.Length - 1
                                                Dim rp As Integer
                                                For rp = 0 To Parts.Part(qp).Points.Length - 1
                                                    ' Only vertices before new_point2 in ring order are
                                                    ' checked against the diameter circle.
                                                    If ip = qp And jp = rp Then Exit For
                                                    distance = FirstCircleCenter.DistanceToInMiles(Parts.Part(qp).Points(rp))
                                                    If distance > FirstCircleRadius Then
                                                        ' See if we can find three points to enclose.
                                                        threepoint(newPoint, new_point2, Parts.Part(qp).Points(rp), FirstCircleCenter, FirstCircleRadius)
                                                    End If
                                                Next rp
                                                ' VB keeps rp at its exit value after Exit For, so
                                                ' this repeats the stop only when the inner loop
                                                ' ended on new_point2; a loop that ran out leaves rp
                                                ' past the ring end.
                                                If ip = qp And jp = rp Then Exit For
                                            Next qp
                                        End If
                                    End If
                                Next jp
                                ' Same exit test for the ip and jp scan: true only when jp stopped
                                ' at the outside point itself.
                                If PolyNum = ip And ConvexHullPointsNum = jp Then
                                    'stop once the loop comes back to the current point
                                    Exit For
                                End If
                            Next ip
                        End If
                    End If
                Next ConvexHullPointsNum
            Next PolyNum
            ' FirstCircleCenter is changed in place or replaced by threepoint along the way, so
            ' the result reflects the last circle built.
            Return New MapCircle(FirstCircleCenter, FirstCircleRadius)
        End Function

        ''' <summary>
        ''' Replaces center and radius with the circle through all three points, using the mapvector
        ''' type: the normal of the plane through the three vectors gives the center direction.
        ''' </summary>
        Private Sub threepoint(ByVal p1 As MapPoint, ByVal p2 As MapPoint, ByVal p3 As MapPoint, ByRef center As MapPoint, ByRef radius As Double)

            ' The normal of the plane through the three points gives the center.
            Dim v1 As New mapvector(p1)
            Dim v2 As New mapvector(p2)
            Dim v3 As New mapvector(p3)
            ' The cross product of two difference vectors is normal to the plane holding all three
            ' points, and unit scales it to length 1.
            Dim n As mapvector = v1.diff(v2).cross(v1.diff(v3)).unit
            ' The normal can come out facing either way, so it is flipped when it points away from
            ' v1; this puts the center on the same side as the points rather than opposite them.
            If n.dot(v1) < 0 Then n = n.scale(-1)

            ' n is the center. Turn it back into spherical coordinates.
            center = n.spherical

            ' Calculate the radius.
            radius = center.DistanceToInMiles(p1)

        End Sub

#End Region

#Region "Shared Class functons MakeTriangle and MakeQuad"

        ''' <summary>
        ''' Convenience overload that wraps the six coordinates as three MapPoints in the order
        ''' given.
        ''' </summary>
        Public Shared Function MakeTriangle(ByVal ax As Double, ByVal ay As Double, ByVal bx As Double, ByVal by As Double, ByVal cx As Double, ByVal cy As Double) As MapPoly
            Return MakeTriangle(New MapPoint(ax, ay), New MapPoint(bx, by), New MapPoint(cx, cy))
        End Function

        ''' <summary>
        ''' Builds a single-ring MapPoly with the three vertices in argument order; winding follows
        ''' that order and nothing is sorted.
        ''' </summary>
        Public Shared Function MakeTriangle(ByVal a As MapPoint, ByVal b As MapPoint, ByVal c As MapPoint) As MapPoly
            Dim newpoly As New MapPoly
            newpoly.Parts = New MapParts
            newpoly.Parts.Part = New MapPoints(0) {}
            newpoly.Parts.Part(0) = New MapPoints

            newpoly.Parts.Part(0).Points = New MapPoint(2) {}
            newpoly.Parts.Part(0).Points(0) = New MapPoint(a)
            newpoly.Parts.Part(0).Points(1) = New MapPoint(b)
            newpoly.Parts.Part(0).Points(2) = New MapPoint(c)
            Return newpoly
        End Function

        ''' <summary>
        ''' Convenience overload that wraps the eight coordinates as four MapPoints in the order
        ''' given.
        ''' </summary>
        Public Shared Function MakeQuad(ByVal ax As Double, ByVal ay As Double, ByVal bx As Double, ByVal by As Double, ByVal cx As Double, ByVal cy As Double, ByVal dx As Double, ByVal dy As Double) As MapPoly
            Return MakeQuad(New MapPoint(ax, ay), New MapPoint(bx, by), New MapPoint(cx, cy), New MapPoint(dx, dy))
        End Function

        ''' <summary>
        ''' Builds a single-ring MapPoly with the four vertices in argument order, so crossed input
        ''' yields a self-crossing ring.
        ''' </summary>
        Public Shared Function MakeQuad(ByVal a As MapPoint, ByVal b As MapPoint, ByVal c As MapPoint, ByVal d As MapPoint) As MapPoly
            Dim newpoly As New MapPoly
            newpoly.Parts = New MapParts
            newpoly.Parts.Part = New MapPoints(0) {}
            newpoly.Parts.Part(0) = New MapPoints
            newpoly.Parts.Part(0).Points = New MapPoint(3) {}
            newpoly.Parts.Part(0).Points(0) = New MapPoint(a)
            newpoly.Parts.Part(0).Points(1) = New MapPoint(b)
            newpoly.Parts.Part(0).Points(2) = New MapPoint(c)
            newpoly.Parts.Part(0).Points(3) = New MapPoint(d)
            Return newpoly
        End Function

#End Region

        ''' <summary>
        ''' Ear-clipping triangulation of each ring on its own: a circular linked list of remaining
        ''' vertices is kept, and an ear is cut off repeatedly until three vertices remain. A ring
        ''' of n points yields n - 2 triangles.
        ''' </summary>
        Public Function TriangleDecomposition() As MapPoly()
            ' Calculate the maximum number of triangles we'll need.
            Dim num_triangles As Integer = 0

            For i As Integer = 0 To Parts.Part.Length - 1
                If Parts.Part(i).Points.Length > 0 Then
                    ' Rings with 4 and 5 points reserve 2 + 3 = 5 triangle slots.
                    num_triangles += Parts.Part(i).Points.Length - 2
                    ' Rings with one or two points cannot be triangulated and raise an exception;
                    ' empty rings are skipped.
                    If Parts.Part(i).Points.Length < 3 Then Throw New System.Exception("Part " + CStr(i) + "is not a polygon")
                End If
            Next i
            ' Allocated once from the total count, then filled in order as ears are cut.
            Dim polys(num_triangles - 1) As MapPoly

            ' Separate into triangles.
            num_triangles = 0
            Dim nextlocal As Integer()
            Dim prevlocal As Integer()
            For partNum As Integer = 0 To Parts.Part.Length - 1
                If Parts.Part(partNum).Points.Length > 0 Then
                    ' Note the orientation of the part.

                    Dim is_clockwise As Boolean = Parts.Part(partNum).clockwiseness
                    ' Initialize the linked list.
                    ReDim nextlocal(Parts.Part(partNum).Points.Length - 1)
                    ReDim prevlocal(Parts.Part(partNum).Points.Length - 1)
                    ' For n = 4 the lists become next = [1, 2, 3, 0] and prev = [3, 0, 1, 2] after
                    ' the wrap fixes below.
                    For j As Integer = 0 To Parts.Part(partNum).Points.Length - 1
                        nextlocal(j) = j + 1
                        prevlocal(j) = j - 1
                    Next j
                    ' These two fixes close the list into a ring.
                    nextlocal(Parts.Part(partNum).Points.Length - 1) = 0
                    prevlocal(0) = Parts.Part(partNum).Points.Length - 1

                    ' Repeatedly cut off a triangle.
                    Dim pt0 As Integer = 0  ' Start here.
                    Dim pt1 As Integer      ' An ear.
                    Dim pt3 As Integer
                    Dim pt4 As Integer
                    Dim is_ear As Boolean
                    ' Each pass removes exactly one vertex, so num_left tracks how many remain in
                    ' the list.
                    For num_left As Integer = Parts.Part(partNum).Points.Length To 3 Step -1
                        ' A corner that turns the same way as the part may be an ear.
                        pt1 = pt0
                        ' count limits how many corners are tried in one pass.
                        Dim count As Integer = 0
                        Do
                            ' A corner that turns the same way as the ring is convex and may be an
                            ' ear; reflex corners are passed over.
                            If is_clockwise = Rightward(Parts.Part(partNum).Points(prevlocal(pt1)), Parts.Part(partNum).Points(pt1), Parts.Part(partNum).Points(nextlocal(pt1))) Then
                                ' See if any other part of the polygon
                                ' falls inside the triangle.
                                is_ear = True
                                ' pt4 starts at pt0 and follows next links, so exactly the
                                ' num_left remaining vertices are checked.
                                pt4 = pt0
                                ' pt3 only counts steps; the vertex being tested is pt4.
                                For pt3 = 1 To num_left
                                    ' The corner and its two neighbours are left out, since they
                                    ' are the triangle's own vertices.
                                    If pt4 <> pt1 AndAlso pt4 <> prevlocal(pt1) AndAlso pt4 <> nextlocal(pt1) AndAlso _
                                        InTriangle( _
                                        Parts.Part(partNum).Points(pt4), _
                                        Parts.Part(partNum).Points(prevlocal(pt1)), _
                                        Parts.Part(partNum).Points(pt1), _
                                        Parts.Part(partNum).Points(nextlocal(pt1))) _
                                        Then
                                        is_ear = False
                                        Exit For
                                    End If
                                    pt4 = nextlocal(pt4)
                                Next pt3

                                ' Split this piece off if it does not contain
                                ' any other vertices.
                                If is_ear Then
                                    ' We've found an ear. Split it off as a triangle.
                                    polys(num_triangles) = MapPoly.MakeTriangle( _
                                            Parts.Part(partNum).Points(prevlocal(pt1)), _
                                            Parts.Part(partNum).Points(pt1), _
                                            Parts.Part(partNum).Points(nextlocal(pt1)))
                                    num_triangles += 1

                                    ' Remove the vertex from the polygon.
                                    If pt0 = pt1 Then pt0 = nextlocal(pt1)
                                    ' Unlinks pt1 by joining its neighbours; pt0 was moved off pt1
                                    ' first so the next pass does not start on a removed vertex.
                                    nextlocal(prevlocal(pt1)) = nextlocal(pt1)
                                    prevlocal(nextlocal(pt1)) = prevlocal(pt1)

                                    Exit Do
                                End If
                            End If

                            ' Move to the next point.
                            pt1 = nextlocal(pt1)

                            ' Since there is at least one ear in every non-degenerate polygon,
                            ' we will always be able to cut one off. Just in case the polygon
                            ' is degenerate, check for an infinite loop.
                            count += 1
                            ' More tries than remaining vertices means no ear exists in this pass,
                            ' which stops the loop with an exception.
                            If count > num_left Then Throw New System.Exception("Soemthing wrong in Triangle Decomposition, no 'ear' found, suspect non-simple polygon")
                        Loop
                    Next num_left
                End If

            Next partNum

            ' Return the result.
            Return polys
        End Function

#Region "TriangleDecomposition Helper functions Rightward (is a triangle) and InTriangle"

        ' Return true if the three points are in clockwise order.
        Private Function Rightward(ByVal p1 As MapPoint, ByVal p2 As MapPoint, ByVal p3 As MapPoint) As Boolean
            ' For (0,0), (1,0), (0,1) the cross value is 1*1 - 0*0 = 1, not below 0, so the result
            ' is False; a collinear triple gives 0 and also False.
            Return ((p2.X - p1.X) * (p3.Y - p1.Y) - (p3.X - p1.X) * (p2.Y - p1.Y) < 0)
        End Function

        ' Return true if the point is inside the triangle.
        Private Function InTriangle(ByVal p As MapPoint, ByVal a As MapPoint, ByVal b As MapPoint, ByVal c As MapPoint) As Boolean
            ' All three SameSide checks must pass, each pairing one corner with the other two; a
            ' point lying on an edge depends on how MapPoint.SameSide treats equality.
            Dim result As Boolean = (p.SameSide(a, _
                b, c) AndAlso p.SameSide(b, a, c) AndAlso p.SameSide(c, _
                a, b))

            Return result
        End Function

#End Region

        ''' <summary>
        ''' One crossing between two rings: seg1 and seg2 are the segment indexes in the first and
        ''' second ring, ipoint the crossing, and used marks rows already visited by WalkEdges.
        ''' </summary>
        Private Structure cIRow
            Public seg1 As Integer
            Public seg2 As Integer
            Public ipoint As MapPoint
            Public used As Boolean
        End Structure

        ''' <summary>
        ''' Crossing table for one pair of rings: builditable fills it and stores both rings with
        ''' their orientation flags, and WalkEdges consumes it to trace output rings. One instance
        ''' is reused across pairs because builditable clears it first.
        ''' </summary>
        Private Class cItables

            ''' <summary>
            ''' Nothing means no crossings, which is what empty reports.
            ''' </summary>
            Public itable() As cIRow
            Private p1 As MapPoints
            Private p2 As MapPoints
            ''' <summary>
            ''' Orientation flags after the optional reversal; getdirection reads them to choose the
            ''' walking direction.
            ''' </summary>
            Private poly1clockwise As Boolean
            Private poly2clockwise As Boolean

            Public Sub clear()
                itable = Nothing
            End Sub

            Public Function empty() As Boolean
                Return (itable Is Nothing)
            End Function

            ''' <summary>
            ''' Grows the array by one slot per call and appends the row as unused.
            ''' </summary>
            Public Sub add(ByVal seg1 As Integer, ByVal seg2 As Integer, ByVal ipoint As MapPoint)
                If itable Is Nothing Then
                    ReDim itable(0)
                Else
                    ReDim Preserve itable(itable.Length)
                End If
                itable(itable.Length - 1).seg1 = seg1
                itable(itable.Length - 1).seg2 = seg2
                itable(itable.Length - 1).ipoint = ipoint
                itable(itable.Length - 1).used = False
            End Sub

            ''' <summary>
            ''' Returns the first unused row or -1; itable must not be Nothing, which holds when
            ''' callers first check empty.
            ''' </summary>
            Public Function find() As Integer
                ' find an INTERSECTION which is not "used"
                For i As Integer = 0 To itable.Length - 1
                    If Not itable(i).used Then
                        Return i
                    End If
                Next
                Return -1
            End Function

            ''' <summary>
            ''' Records every crossing between the two rings. A crossing that lands exactly on a
            ''' vertex causes that vertex to be nudged and the whole table to be rebuilt, for up to
            ''' 10 passes.
            ''' </summary>
            Public Sub builditable(ByVal pt1 As MapPoints, ByVal pt2 As MapPoints, Optional ByVal revcw1 As Boolean = False, Optional ByVal revcw2 As Boolean = False)
                'check for clockwise, optionally reversed.
                p1 = pt1
                ' Xor with the reverse flag inverts the stored orientation; a clockwise ring with
                ' revcw1 True is stored as counterclockwise.
                poly1clockwise = p1.clockwiseness Xor revcw1
                p2 = pt2
                poly2clockwise = p2.clockwiseness Xor revcw2

                Dim needtonudge As Boolean = False
                Dim intersects As MapPoint
                Dim nudgeCounter As Integer = 0

                ' Each pass clears and rebuilds the table, since a nudge moves a vertex and can
                ' change rows already recorded.
                Do
                    needtonudge = False
                    nudgeCounter += 1
                    Me.clear()
                    ' Find every pair of lines that intersect.
                    For i1 As Integer = 0 To p1.Points.Length - 1
                        For i2 As Integer = 0 To p2.Points.Length - 1
                            'check for cross over
                            intersects = p1.LineSegment(i1).IntersectsLineAt(p2.LineSegment(i2))
                            ' Every index is tested, including the last, so the wrap-around edge
                            ' from the last point back to the first is covered, matching the Mod
                            ' end checks below.
                            If Not intersects Is Nothing Then
                                Dim pointsRE As Boolean = False
                                'make sure intersection does not occur at a point.
                                If intersects.Equals(p1.Points(i1)) Then
                                    Nudge(p1, i1, poly1clockwise, p2, i2, poly2clockwise)
                                    pointsRE = True
                                End If
                                If intersects.Equals(p1.Points((i1 + 1) Mod p1.Points.Length)) Then
                                    Nudge(p1, (i1 + 1) Mod p1.Points.Length, poly1clockwise, p2, i2, poly2clockwise)
                                    pointsRE = True
                                End If
                                If intersects.Equals(p2.Points(i2)) Then
                                    Nudge(p2, i2, poly2clockwise, p1, i1, poly1clockwise)
                                    pointsRE = True
                                End If
                                If intersects.Equals(p2.Points((i2 + 1) Mod p2.Points.Length)) Then
                                    Nudge(p2, (i2 + 1) Mod p2.Points.Length, poly2clockwise, p1, i1, poly1clockwise)
                                    pointsRE = True
                                End If
                                ' After any nudge the crossing is recomputed; if the segments no
                                ' longer cross, intersects becomes Nothing and no row is added in
                                ' this pass.
                                If pointsRE Then
                                    intersects = p1.LineSegment(i1).IntersectsLineAt(p2.LineSegment(i2))
                                    needtonudge = True
                                End If
                            End If

                            ' Collinear overlapping segments have no single crossing point, so
                            ' both ends of the overlap are recorded instead.
                            If Not intersects Is Nothing Then
                                ' We found an intersection between lines i1 and i2.
                                ' Make sure that they don't just lie on top of each other.
                                If Not p1.LineSegment(i1).IsCoincident(p2.LineSegment(i2)) Then
                                    Me.add(i1, i2, intersects)
                                Else
                                    ' Overlapping segments add both ends of the overlap.
                                    Dim overlap(2) As MapPoint
                                    ' overlap is replaced by the array OverLap returns; only its
                                    ' first two entries are read.
                                    overlap = p1.LineSegment(i1).OverLap(p2.LineSegment(i2))
                                    Me.add(i1, i2, overlap(0))
                                    Me.add(i1, i2, overlap(1))
                                End If
                            End If
                        Next i2
                    Next i1
                Loop While needtonudge And nudgeCounter < 10
                ' Still needing a nudge after the tenth pass ends the build with an exception
                ' rather than walking an unreliable table.
                If needtonudge Then
                    Throw New System.Exception("Too many nudges required")
                End If

            End Sub

            ' Move a point a tiny distance off the other line so the floating point arithmetic works better
            Private Sub Nudge(ByRef m As MapPoints, ByVal i As Integer, ByVal clockwise As Boolean, ByRef m2 As MapPoints, ByVal j As Integer, ByVal cw2 As Boolean)
                'First move m.points(i) along the normal of the line through its neighbours
                Dim xd, yd As Double
                ' Moves vertex i of ring m by 1e-6 along the normal of the chord joining its two
                ' neighbours, which changes the rings handed to builditable. Neighbours (0,0) and
                ' (2,0) on a clockwise ring give a unit chord (1,0) and a shift of +1e-6 in Y.
                xd = m.Points(wrap(i + 1, m.Count(False))).X - m.Points(wrap(i - 1, m.Count(False))).X
                yd = m.Points(wrap(i + 1, m.Count(False))).Y - m.Points(wrap(i - 1, m.Count(False))).Y

                ' Equal neighbours, as in a two-point ring where wrap sends i-1 and i+1 to the
                ' same index, give d = 0 and raise an exception.
                Dim d As Double = Math.Sqrt(xd ^ 2 + yd ^ 2)
                If d = 0 Then Throw New System.Exception("Line has no length!")
                xd /= d
                yd /= d
                ' Counterclockwise rings shift the vertex to the opposite side, so it moves the
                ' same way relative to the ring's interior.
                If Not clockwise Then
                    xd = -xd
                    yd = -yd
                End If
                ' Adding (-yd, xd) turns the unit chord a quarter turn, giving the normal
                ' direction for the shift.
                m.Points(i).X -= yd * 0.000001
                m.Points(i).Y += xd * 0.000001

                'secondly check to see if were parallel
                'if we are then move them apart
                Dim xd2, yd2 As Double
                ' Direction of segment j of the other ring, not yet normalised when the dot
                ' product below is taken.
                xd2 = m2.Points(wrap(j + 1, m2.Count(False))).X - m2.Points(j).X
                yd2 = m2.Points(wrap(j + 1, m2.Count(False))).Y - m2.Points(j).Y
                ' A second shift happens when the dot product of the unit chord with the other
                ' segment's direction is within 0.001 of zero; a chord (1,0) against a segment
                ' (0,2) gives 0 and triggers it.
                If Math.Abs(xd * xd2 + yd * yd2) <= 0.001 Then
                    d = Math.Sqrt(xd2 ^ 2 + yd2 ^ 2)
                    If d <> 0 Then
                        xd2 /= d
                        yd2 /= d
                        If Not cw2 Then
                            xd2 = -xd2
                            yd2 = -yd2
                        End If
                        ' The second 1e-6 shift follows the other segment's normal, with its side
                        ' set by cw2.
                        m.Points(i).X -= yd2 * 0.000001
                        m.Points(i).Y += xd2 * 0.000001

                    End If
                End If
            End Sub

            ''' <summary>
            ''' With direction -1 returns segment onseg's start point, otherwise its end point;
            ''' onseg 3 on a four point ring with direction 1 wraps to point 0.
            ''' </summary>
            Private Function getendpoint(ByVal onpoly1 As Boolean, ByVal onseg As Integer, ByVal direction As Integer, ByRef p1 As MapPoints, ByRef p2 As MapPoints) As MapPoint
                Return CType(IIf(onpoly1, p1, p2), MapPoints).Points((onseg + IIf(direction = -1, 0, 1)) Mod IIf(onpoly1, p1.Points.Length, p2.Points.Length))
            End Function

            ''' <summary>
            ''' Returns the segment of the other ring at the row: p2's seg2 while walking ring 1,
            ''' p1's seg1 while walking ring 2.
            ''' </summary>
            Private Function gl(ByVal onpoly1 As Boolean, ByVal row As Integer, ByRef p1 As MapPoints, ByVal p2 As MapPoints) As MapLineSegment
                If Not onpoly1 Then
                    Return p1.LineSegment(itable(row).seg1)
                Else
                    Return p2.LineSegment(itable(row).seg2)
                End If
            End Function

            'When looking for an outgoing line at a point, the cross product tells the side:
            'if the outgoing linesegment lies counterclockwise the result is -1, if CW it is 1
            Private Function getdirection(ByVal onpoly1 As Boolean, ByVal row As Integer, ByVal p1clockwise As Boolean, ByVal p2clockwise As Boolean, ByRef p1 As MapPoints, ByRef p2 As MapPoints) As Integer
                ' The cross product of the walked segment with the other ring's segment at the
                ' crossing, negated when the other ring is stored as clockwise, sets the
                ' direction; 0.5 with a clockwise p2 becomes -0.5, so the walk goes backwards
                ' along p1.
                Dim x As Double = 0.0
                Dim sign As Integer = 0
                If onpoly1 Then
                    x = p1.LineSegment(itable(row).seg1).CrossProd(p2.LineSegment(itable(row).seg2))
                    If p2clockwise Then x = -x
                Else
                    x = p2.LineSegment(itable(row).seg2).CrossProd(p1.LineSegment(itable(row).seg1))
                    If p1clockwise Then x = -x
                End If
                ' Only the sign is returned; a zero cross product counts as 1.
                If x < 0 Then
                    sign = -1
                Else
                    sign = 1
                End If
                Return sign
            End Function

            ''' <summary>
            ''' Negative indexes map to n - 1, so wrap(-1, 5) = 4, and any other index is taken Mod
            ''' n, so wrap(7, 5) = 2.
            ''' </summary>
            Private Function wrap(ByVal i As Integer, ByVal n As Integer) As Integer
                If i < 0 Then
                    Return n - 1
                End If

                Return i Mod n
            End Function

            ''' <summary>
            ''' Traces closed rings through the crossing table: from an unused row it walks ring 1,
            ''' and at each nearest crossing ahead it switches rings, until it returns to the
            ''' starting row. Each closed walk becomes one ring of the result.
            ''' </summary>
            Public Function WalkEdges() As MapPoly
                Dim startRow As Integer = 0
                Dim onpoly1 As Boolean = False
                Dim nextseg As Integer = 0
                Dim direction As Integer = 0
                Dim mindist As Double = 0.0
                Dim ploy As New MapPoly
                Do
                    Dim points As New MapPoints
                    Dim first As Boolean = True
                    ' Each outer pass starts a new output ring from the first unused row; when
                    ' none remain the walk is done.
                    startRow = Me.find
                    If startRow = -1 Then
                        Exit Do
                    End If
                    points.Add(itable(startRow).ipoint)
                    Dim startpoint As MapPoint = itable(startRow).ipoint
                    ' Every ring starts on ring 1 at the start row's seg1.
                    onpoly1 = True
                    nextseg = itable(startRow).seg1
                    direction = Me.getdirection(onpoly1, startRow, Me.poly1clockwise, Me.poly2clockwise, p1, p2)
                    Do
                        ' l runs from the current position to the end of the current segment in
                        ' the walking direction, so only crossings ahead of the current position
                        ' are found.
                        Dim l As New MapLineSegment(startpoint, Me.getendpoint(onpoly1, nextseg, direction, p1, p2))
                        Dim dist As Double = 0.0
                        'On the first step the starting row is skipped, so the walk
                        'can only end by coming back to it.
                        Dim nextgap As Double = 0.0, nextrow As Integer = -1
                        Dim nextpt As MapPoint
                        ' Candidate rows must lie on the current segment of the current ring and
                        ' be unused.
                        For row As Integer = 0 To Me.itable.Length - 1
                            If Not (first And row = startRow) And (Not Me.itable(row).used) And _
                             ((onpoly1 And Me.itable(row).seg1 = nextseg) _
                              Or Not onpoly1 And Me.itable(row).seg2 = nextseg) Then
                                ' The crossing is recomputed from l and the other ring's segment
                                ' rather than read from ipoint, so only crossings on the remaining
                                ' stretch of the segment qualify.
                                Dim crossing As MapPoint = l.IntersectsLineAt(gl(onpoly1, _
                                row, p1, p2))
                                If Not crossing Is Nothing Then
                                    dist = crossing.DistanceTo(startpoint)
                                    ' The closest crossing ahead wins, so crossings along one
                                    ' segment are taken in order.
                                    If nextrow = -1 OrElse dist < nextgap Then
                                        nextrow = row
                                        nextgap = dist
                                        nextpt = crossing
                                    End If
                                End If
                            End If
                        Next
                        ' No crossing ahead: the walk moves to the segment end, adds that vertex
                        ' and steps to the next segment in the walking direction.
                        If nextrow = -1 Then
                            startpoint = CType(IIf(onpoly1, p1, p2), MapPoints).Points((nextseg + IIf(direction < 0, 0, 1)) Mod IIf(onpoly1, p1.Points.Length, p2.Points.Length))
                            points.Add(startpoint)
                            ' Stepping backwards from segment 0 on a four point ring gives
                            ' wrap(-1, 4) = 3.
                            nextseg = wrap(nextseg + direction, CInt((IIf(onpoly1, p1.Points.Length, p2.Points.Length))))
                        Else
                            ' The row is marked used before the close check, so the start row
                            ' becomes used when the ring closes.
                            itable(nextrow).used = True
                            ' Reaching the start row again closes the ring without adding its
                            ' point a second time.
                            If startRow = nextrow Then Exit Do
                            points.Add(nextpt)
                            ' At a crossing the walk switches rings and takes that ring's segment
                            ' index from the same row.
                            onpoly1 = Not onpoly1
                            startpoint = nextpt
                            nextseg = CInt(IIf(onpoly1, itable(nextrow).seg1, itable(nextrow).seg2))
                            direction = Me.getdirection(onpoly1, nextrow, Me.poly1clockwise, Me.poly2clockwise, p1, p2)
                        End If
                        first = False
                    Loop
                    ' Rings are added in the order their start rows appear in the table.
                    ploy.Parts.Add(points)
                Loop
                Return ploy
            End Function

        End Class

    End Class

End Namespace
