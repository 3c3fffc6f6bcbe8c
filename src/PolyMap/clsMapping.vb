' Defines two map-geometry types: a segment between two MapPoint endpoints and an axis-aligned
' rectangle given by Top, Bottom, Left and Right. Segment tests chain together: IntersectsLineAt
' does the parametric crossing math, Intersects wraps it, and ShortestLine uses it before trying
' endpoint distances, which feeds DistanceTo and DistanceToInMiles. Extent turns a segment into a
' MapRect. Buffer and MapRect.ToPolygon produce MapPoly shapes. MapRect's Add, intersect, Contains
' and Center work as if Y grows upward (Top >= Bottom) and Right >= Left, but no constructor
' reorders the values.
Option Strict Off
Option Explicit On

Namespace PolyMap

''' <summary>
''' Endpoints are public fields and stay Nothing after the parameterless constructor. The X1..Y2
''' getters and most methods read through them without a check.
''' </summary>
Public Class MapLineSegment
    Public Name As String
    Public Point1 As MapPoint
    Public Point2 As MapPoint

    ''' <summary>
    ''' Point1 and Point2 stay Nothing here. Only the X1..Y2 setters create them on demand, so Copy
    ''' and FromString cannot be used on such a segment until both points exist.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Name is not taken from LineSeg. It comes from Named, which defaults to an empty string. New
    ''' MapPoint objects are built from the source endpoints rather than storing the source's
    ''' references.
    ''' </summary>
    Public Sub New(ByVal LineSeg As MapLineSegment, Optional ByVal Named As String = "")

        Me.Point1 = New MapPoint(LineSeg.Point1)
        Me.Point2 = New MapPoint(LineSeg.Point2)
        Me.Name = Named
    End Sub

    Public Sub New(ByVal MapPoint1 As MapPoint, ByVal MapPoint2 As MapPoint, Optional ByVal Named As String = "")

        Me.Point1 = New MapPoint(MapPoint1)
        Me.Point2 = New MapPoint(MapPoint2)
        Me.Name = Named
    End Sub

    Public Sub New(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, Optional ByVal Named As String = "")

        Me.Point1 = New MapPoint(X1, Y1)
        Me.Point2 = New MapPoint(X2, Y2)
        Me.Name = Named
    End Sub

    ''' <summary>
    ''' Each screen point is converted to map coordinates by MapPoint's constructor using MapCoords.
    ''' </summary>
    Public Sub New(ByVal point1 As System.Drawing.Point, ByVal point2 As System.Drawing.Point, ByVal MapCoords As MapCoordinates, Optional ByVal Named As String = "")

        Me.Point1 = New MapPoint(point1, MapCoords)
        Me.Point2 = New MapPoint(point2, MapCoords)
        Me.Name = Named
    End Sub
    ''' <summary>
    ''' The setter creates a missing endpoint, so a segment made with New() can be filled coordinate
    ''' by coordinate. The getter does not create it, so reading before any set dereferences
    ''' Nothing.
    ''' </summary>
    Public Property X1() As Double
        Get
            Return Me.Point1.X
        End Get
        Set(ByVal Value As Double)
            If Me.Point1 Is Nothing Then
                Me.Point1 = New MapPoint
            End If
            Me.Point1.X = Value
        End Set
    End Property

    Public Property Y1() As Double
        Get
            Return Me.Point1.Y
        End Get
        Set(ByVal Value As Double)
            If Me.Point1 Is Nothing Then
                Me.Point1 = New MapPoint
            End If
            Me.Point1.Y = Value
        End Set
    End Property

    Public Property X2() As Double
        Get
            Return Me.Point2.X
        End Get
        Set(ByVal Value As Double)
            If Me.Point2 Is Nothing Then
                Me.Point2 = New MapPoint
            End If
            Me.Point2.X = Value
        End Set
    End Property

    Public Property Y2() As Double
        Get
            Return Me.Point2.Y
        End Get
        Set(ByVal Value As Double)
            If Me.Point2 Is Nothing Then
                Me.Point2 = New MapPoint
            End If
            Me.Point2.Y = Value
        End Set
    End Property

    Public Function Length() As Double

        Return Me.Point1.DistanceTo(Me.Point2)
    End Function

    Public Function LengthInMiles() As Double

        Return Me.Point1.DistanceToInMiles(Me.Point2)
    End Function

    ''' <summary>
    ''' Ignores Me and compares the two arguments. Direction does not matter, so A-B equals B-A. The
    ''' non-short-circuit And/Or evaluate all four point comparisons.
    ''' </summary>
    Public Function Equals(ByVal LineSegment1 As MapLineSegment, ByVal LineSegment2 As MapLineSegment) As Boolean

        Return (LineSegment1.Point1.Equals(LineSegment2.Point1) And LineSegment1.Point2.Equals(LineSegment2.Point2)) Or (LineSegment1.Point1.Equals(LineSegment2.Point2) And LineSegment1.Point2.Equals(LineSegment2.Point1))
    End Function

    Public Function Equal(ByVal LineSegment As MapLineSegment) As Boolean

        Return (Me.Point1.Equals(LineSegment.Point1) And Me.Point2.Equals(LineSegment.Point2)) Or (Me.Point1.Equals(LineSegment.Point2) And Me.Point2.Equals(LineSegment.Point1))
    End Function

    ''' <summary>
    ''' Writes into the existing endpoint objects through MapPoint.Copy, so both Point1 and Point2
    ''' must already be set.
    ''' </summary>
    Public Sub Copy(ByVal LineSegment As MapLineSegment)

        Me.Point1.Copy(LineSegment.Point1)
        Me.Point2.Copy(LineSegment.Point2)
    End Sub

    Public Sub Copy(ByVal Point1 As MapPoint, ByVal Point2 As MapPoint)

        Me.Point1.Copy(Point1)
        Me.Point2.Copy(Point2)
    End Sub

    Public Sub Copy(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double)

        Me.Point1.X = X1
        Me.Point1.Y = Y1
        Me.Point2.X = X2
        Me.Point2.Y = Y2
    End Sub

    ''' <summary>
    ''' Z-component of the cross product of the two direction vectors. For example, Me (0,0)-(2,0)
    ''' and other (0,0)-(0,3) give 2*3 - 0*0 = 6.
    ''' </summary>
    Public Function CrossProd(ByVal LineSegment As MapLineSegment) As Double

        Return ((Me.X2 - Me.X1) * (LineSegment.Y2 - LineSegment.Y1)) - ((Me.Y2 - Me.Y1) * (LineSegment.X2 - LineSegment.X1))
    End Function

    ''' <summary>
    ''' For the same pair, (0,0)-(2,0) and (0,0)-(0,3), this gives 2*0 + 0*3 = 0, which
    ''' perpendicular treats as a right angle.
    ''' </summary>
    Public Function DotProd(ByVal LineSegment As MapLineSegment) As Double

        Return ((Me.X2 - Me.X1) * (LineSegment.X2 - LineSegment.X1)) + ((Me.Y2 - Me.Y1) * (LineSegment.Y2 - LineSegment.Y1))
    End Function

    ''' <summary>
    ''' Exact floating-point comparison with no tolerance, so nearly parallel segments return False.
    ''' </summary>
    Public Function parallel(ByVal LineSegment As MapLineSegment) As Boolean

        Return Me.CrossProd(LineSegment) = 0
    End Function

    Public Function perpendicular(ByVal LineSegment As MapLineSegment) As Boolean

        Return Me.DotProd(LineSegment) = 0
    End Function

    ''' <summary>
    ''' An angle in radians from Atan2 of Point1 minus Point2, so the direction runs from Point2
    ''' back toward Point1, in the range -π..π. For example, (0,0)-(1,1) gives Atan2(-1,-1) = -3π/4.
    ''' </summary>
    Public Function Slope() As Double

        Return Math.Atan2(Me.Point1.Y - Me.Point2.Y, Me.Point1.X - Me.Point2.X)
    End Function

    ''' <summary>
    ''' Requires an exact zero from MapPoint.DistanceTo, with no tolerance.
    ''' </summary>
    Public Function Intersects(ByVal pt As MapPoint) As Boolean

        Return pt.DistanceTo(Me) = 0
    End Function

    Public Function Intersects(ByVal Line2 As MapLineSegment) As Boolean

        Return Not (Me.IntersectsLineAt(Line2) Is Nothing)
    End Function

    ''' <summary>
    ''' Parametric intersection. denom is the cross product of the directions, hit1 is the position
    ''' along Me and hit2 the position along Line2. Both must be in 0..1 inclusive, so touching ends
    ''' count. For example, Me (0,0)-(2,2) and Line2 (0,2)-(2,0) give denom -8 and num1 = num2 = -4,
    ''' so hit1 = hit2 = 0.5 and the point is (1,1).
    ''' </summary>
    Public Function IntersectsLineAt(ByVal Line2 As MapLineSegment) As MapPoint

        Dim denom As Double
        Dim num1 As Double
        Dim num2 As Double
        Dim hit1 As Double
        Dim hit2 As Double

        denom = 0
        num1 = 0
        num2 = 0
        denom = ((Line2.Y2 - Line2.Y1) * (Me.X2 - Me.X1)) - ((Line2.X2 - Line2.X1) * (Me.Y2 - Me.Y1))
        num1 = ((Line2.X2 - Line2.X1) * (Me.Y1 - Line2.Y1)) - ((Line2.Y2 - Line2.Y1) * (Me.X1 - Line2.X1))
        num2 = ((Me.X2 - Me.X1) * (Me.Y1 - Line2.Y1)) - ((Me.Y2 - Me.Y1) * (Me.X1 - Line2.X1))
        If denom <> 0 Then
            hit1 = CDbl(num1 / denom)
            hit2 = CDbl(num2 / denom)
            If hit1 >= 0 And hit1 <= 1 And hit2 >= 0 And hit2 <= 1 Then
                Return New MapPoint(Me.X1 + (hit1 * (Me.X2 - Me.X1)), Me.Y1 + (hit1 * (Me.Y2 - Me.Y1)))
            Else
                Return Nothing
            End If
        ElseIf num1 = 0 Or num2 = 0 Then
            'The lines are coincident
            Dim resx As Double
            Dim resy As Double
            resx = 0
            resy = 0
            ' Collinear case. It returns the first endpoint that lies in the other segment's X
            ' range (Y range when Me is vertical), trying Me's ends before Line2's. This gives one
            ' shared point, not the whole overlap. For example, Me (0,0)-(4,0) and Line2
            ' (2,0)-(6,0): 0 is not in 2..6, but 4 is, so the result is (4,0).
            If Me.X1 <> Me.X2 Then
                If ValBetween(Me.X1, Line2.X1, Line2.X2) Then
                    resx = Me.X1
                    resy = Me.Y1
                ElseIf ValBetween(Me.X2, Line2.X1, Line2.X2) Then
                    resx = Me.X2
                    resy = Me.Y2
                ElseIf ValBetween(Line2.X1, Me.X1, Me.X2) Then
                    resx = Line2.X1
                    resy = Line2.Y1
                ElseIf ValBetween(Line2.X2, Me.X1, Me.X2) Then
                    resx = Line2.X2
                    resy = Line2.Y2
                Else
                    Return Nothing
                End If
            Else
                resx = Me.X1
                If ValBetween(Me.Y1, Line2.Y1, Line2.Y2) Then
                    resy = Me.Y1
                ElseIf ValBetween(Me.Y2, Line2.Y1, Line2.Y2) Then
                    resy = Me.Y2
                ElseIf ValBetween(Line2.Y1, Me.Y1, Me.Y2) Then
                    resy = Line2.Y1
                ElseIf ValBetween(Line2.Y2, Me.Y1, Me.Y2) Then
                    resy = Line2.Y2
                Else
                    Return Nothing
                End If
            End If
            Return New MapPoint(resx, resy)
        Else
            ' Parallel lines that are not collinear never meet.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Inclusive range test that accepts the bounds a and b in either order.
    ''' </summary>
    Private Function ValBetween(ByVal x As Double, ByVal a As Double, ByVal b As Double) As Boolean

        If a <= b Then
            Return a <= x And x <= b
        Else
            Return b <= x And x <= a
        End If
    End Function

    ''' <summary>
    ''' Uses the same collinearity test as IntersectsLineAt, but the overlap must have positive
    ''' length. For example, (0,0)-(2,0) and (2,0)-(4,0) have max 2 &lt;= min 2, so the result is
    ''' False, while IntersectsLineAt returns (2,0) for them.
    ''' </summary>
    Public Function IsCoincident(ByVal Line2 As MapLineSegment) As Boolean

        Dim denom As Double
        Dim num1 As Double
        Dim num2 As Double

        denom = ((Line2.Y2 - Line2.Y1) * (Me.X2 - Me.X1)) - ((Line2.X2 - Line2.X1) * (Me.Y2 - Me.Y1))
        num1 = ((Line2.X2 - Line2.X1) * (Me.Y1 - Line2.Y1)) - ((Line2.Y2 - Line2.Y1) * (Me.X1 - Line2.X1))
        num2 = ((Me.X2 - Me.X1) * (Me.Y1 - Line2.Y1)) - ((Me.Y2 - Me.Y1) * (Me.X1 - Line2.X1))
        If denom <> 0 Then
            Return False
        ElseIf num1 = 0 Or num2 = 0 Then
            If Me.X1 <> Me.X2 Then
                Return Not (System.Math.Max(Me.X1, Me.X2) <= System.Math.Min(Line2.X1, Line2.X2) Or System.Math.Min(Me.X1, Me.X2) >= System.Math.Max(Line2.X1, Line2.X2))
            Else
                Return Not (System.Math.Max(Me.Y1, Me.Y2) <= System.Math.Min(Line2.Y1, Line2.Y2) Or System.Math.Min(Me.Y1, Me.Y2) >= System.Math.Max(Line2.Y1, Line2.Y2))
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Zero whenever the segments cross, because ShortestLine then returns a zero-length segment.
    ''' </summary>
    Public Function DistanceTo(ByVal Line2 As MapLineSegment) As Double

        Return Me.ShortestLine(Line2).Length()
    End Function

    Public Function DistanceToInMiles(ByVal Line2 As MapLineSegment) As Double

        Return Me.ShortestLine(Line2).LengthInMiles()
    End Function

    ''' <summary>
    ''' When the segments do not cross, the closest approach of two segments involves an endpoint of
    ''' one of them. So it measures each of the four endpoints to the point NearestPointOnLine gives
    ''' on the other segment. The strict &lt; keeps the earlier candidate on ties, in the order
    ''' Me.Point1, Me.Point2, Line2.Point1, Line2.Point2.
    ''' </summary>
    Private Function ShortestLine(ByVal Line2 As MapLineSegment) As MapLineSegment

        Dim crosspt As MapPoint
        Dim shortlen As Double
        Dim templen As Double
        Dim shortline As MapLineSegment
        Dim tempApt As MapPoint

        crosspt = Me.IntersectsLineAt(Line2)
        If Not crosspt Is Nothing Then
			Return New MapLineSegment(crosspt, crosspt)
        End If
        shortlen = 0
        templen = 0
        tempApt = Me.Point1.NearestPointOnLine(Line2)
        shortlen = Me.Point1.DistanceTo(tempApt)
        shortline = New MapLineSegment(Me.Point1, tempApt)
        tempApt = Me.Point2.NearestPointOnLine(Line2)
        templen = Me.Point2.DistanceTo(tempApt)
        If templen < shortlen Then
            shortlen = templen
			shortline = New MapLineSegment(Me.Point2, tempApt)
        End If
        tempApt = Line2.Point1.NearestPointOnLine(Me)
        templen = Line2.Point1.DistanceTo(tempApt)
        If templen < shortlen Then
            shortlen = templen
			shortline = New MapLineSegment(Line2.Point1, tempApt)
        End If
        tempApt = Line2.Point2.NearestPointOnLine(Me)
        templen = Line2.Point2.DistanceTo(tempApt)
        If templen < shortlen Then
            shortlen = templen
			shortline = New MapLineSegment(Line2.Point2, tempApt)
        End If
        Return shortline
    End Function

    ''' <summary>
    ''' Writes X1,Y1,X2,Y2 in invariant culture, so the decimal separator is always a period.
    ''' FromString's Val also reads only the period, so the two round-trip.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return Me.Point1.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Me.Point1.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Me.Point2.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Me.Point2.Y.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Needs at least four comma-separated parts, or indexing throws. Val returns 0 for text that
    ''' does not start with a number. Both endpoints must already exist.
    ''' </summary>
    Public Sub FromString(ByVal StringVal As String)

        Dim strPts() As String

        strPts = StringVal.Split(",")
        Me.Point1.X = Val(strPts(0))
        Me.Point1.Y = Val(strPts(1))
        Me.Point2.X = Val(strPts(2))
        Me.Point2.Y = Val(strPts(3))
    End Sub

    ''' <summary>
    ''' Orders the corners so that Top is the larger Y, Bottom the smaller, Left the smaller X and
    ''' Right the larger. For example, (3,1)-(1,5) takes the outer Else and inner If, giving
    ''' MapRect(5, 1, 1, 3).
    ''' </summary>
    Public Function Extent() As MapRect

        If Me.Point1.X < Me.Point2.X Then
            If Me.Point1.Y < Me.Point2.Y Then
                Return New MapRect(Me.Point2.Y, Me.Point1.Y, Me.Point1.X, Me.Point2.X)
            Else
                Return New MapRect(Me.Point1.Y, Me.Point2.Y, Me.Point1.X, Me.Point2.X)
            End If
        Else
            If Me.Point1.Y < Me.Point2.Y Then
                Return New MapRect(Me.Point2.Y, Me.Point1.Y, Me.Point2.X, Me.Point1.X)
            Else
                Return New MapRect(Me.Point1.Y, Me.Point2.Y, Me.Point2.X, Me.Point1.X)
            End If
        End If
    End Function

    Public Function OverLap(ByVal Line2 As MapLineSegment) As MapPoint()

        Dim ptarr() As MapPoint
        Dim counter As Integer

        ' ReDim ptarr(2) creates three slots, 0..2. Unfilled slots stay Nothing, and filled ones
        ' hold the segments' own MapPoint references, not new copies. For example, Me (0,0)-(4,0)
        ' and Line2 (2,0)-(6,0) give [(4,0), (2,0), Nothing].
        ReDim ptarr(2)
        counter = 0
        ' Only X ranges are compared (Y ranges when Me is vertical), and nothing checks that the
        ' segments share a line. A candidate is skipped when it equals the first point stored
        ' or when all three slots are already filled.
        If Me.Point1.X <> Me.Point2.X Then
            If between(Me.Point1.X, Line2.Point1.X, Line2.Point2.X) Then
                If (counter = 0) OrElse Not ptarr(0).Equals(Me.Point1) Then
					ptarr(counter) = Me.Point1
                    counter = counter + 1
                End If
            End If
            If between(Me.Point2.X, Line2.Point1.X, Line2.Point2.X) Then
                If counter = 0 OrElse Not ptarr(0).Equals(Me.Point2) Then
					ptarr(counter) = Me.Point2
                    counter = counter + 1
                End If
            End If
            If between(Line2.Point1.X, Me.Point1.X, Me.Point2.X) Then
                If counter = 0 OrElse Not ptarr(0).Equals(Line2.Point1) Then
					ptarr(counter) = Line2.Point1
                    counter = counter + 1
                End If
            End If
            If between(Line2.Point2.X, Me.Point1.X, Me.Point2.X) Then
                If counter < 3 AndAlso (counter = 0 OrElse Not ptarr(0).Equals(Line2.Point2)) Then
					ptarr(counter) = Line2.Point2
                    counter = counter + 1
                End If
            End If
		Else
            If between(Me.Point1.Y, Line2.Point1.Y, Line2.Point2.Y) Then
                If counter = 0 OrElse Not ptarr(0).Equals(Me.Point1) Then
					ptarr(counter) = Me.Point1
                    counter = counter + 1
                End If
            End If
            If between(Me.Point2.Y, Line2.Point1.Y, Line2.Point2.Y) Then
                If counter = 0 OrElse Not ptarr(0).Equals(Me.Point2) Then
					ptarr(counter) = Me.Point2
                    counter = counter + 1
                End If
            End If
            If between(Line2.Point1.Y, Me.Point1.Y, Me.Point2.Y) Then
                If counter = 0 OrElse Not ptarr(0).Equals(Line2.Point1) Then
					ptarr(counter) = Line2.Point1
                    counter = counter + 1
                End If
            End If
            If between(Line2.Point2.Y, Me.Point1.Y, Me.Point2.Y) Then
                If counter < 3 AndAlso (counter = 0 OrElse Not ptarr(0).Equals(Line2.Point2)) Then
					ptarr(counter) = Line2.Point2
                    counter = counter + 1
                End If
            End If
        End If
        Return ptarr
    End Function

    ''' <summary>
    ''' The same inclusive either-order test as ValBetween, but with the value passed first.
    ''' </summary>
    Private Function between(ByVal a As Double, ByVal b As Double, ByVal c As Double) As Boolean

        If b < c Then
            Return b <= a And a <= c
        Else
            Return c <= a And a <= b
        End If
    End Function

    ''' <summary>
    ''' Returns the endpoints in map units, unscaled, with each Double narrowed to Single.
    ''' </summary>
    Public Function ToPointF(ByVal MapCoord As MapCoordinates) As System.Drawing.PointF()

        Dim newpt As System.Drawing.PointF
        Dim tarr(1) As System.Drawing.PointF

        newpt.X = Me.Point1.X
        newpt.Y = Me.Point1.Y
        tarr(0) = newpt
        newpt = New System.Drawing.PointF
        newpt.X = Me.Point2.X
        newpt.Y = Me.Point2.Y
        tarr(1) = newpt
        Return tarr
    End Function

    ''' <summary>
    ''' Converts to pixel positions: X is the offset from Left divided by XtoLon, and Y is the
    ''' offset down from Top divided by YtoLat, so larger Y maps to a smaller pixel Y. For example,
    ''' Left -100, XtoLon 0.01 and X -99.5 give pixel X 50.
    ''' </summary>
    Public Function ToPixPointF(ByVal MapCoord As MapCoordinates) As System.Drawing.PointF()

        Dim newpt As System.Drawing.PointF
        Dim tarr(1) As System.Drawing.PointF

        newpt.X = (Me.Point1.X - MapCoord.Left) / MapCoord.XtoLon
        newpt.Y = (MapCoord.Top - Me.Point1.Y) / MapCoord.YtoLat
        tarr(0) = newpt
        newpt = New System.Drawing.PointF
        newpt.X = (Me.Point2.X - MapCoord.Left) / MapCoord.XtoLon
        newpt.Y = (MapCoord.Top - Me.Point2.Y) / MapCoord.YtoLat
        tarr(1) = newpt
        Return tarr
    End Function

    Public Function ToLine() As MapLine

        Return New MapLine(Me)
    End Function

    ''' <summary>
    ''' The divisors are miles per degree (latitude rising slightly toward the poles, longitude
    ''' shrinking by the cosine of the mean latitude), so Distance is read as miles and turned into
    ''' degree offsets. For example, Distance 1 at mean latitude 0 gives dlat ≈ 0.01456 and dlon ≈
    ''' 0.01446. All changes go to the copy tSeg, so Me is left untouched.
    ''' </summary>
    Public Function Buffer(ByVal Distance As Double, Optional ByVal Rounded As Boolean = False) As MapPoly

        Dim dlat As Double
        Dim dlon As Double
        Dim theta As Double
		Dim thetaPerpendicular As Double
        Dim tSeg As MapLineSegment
        Dim tmppolypts As MapPoints

        'Create Polygon
        'Find the line's slope angle
        theta = 0
        thetaPerpendicular = 0
        tmppolypts = New MapPoints
		' Find Scales for the distance at that lattitude.
		tSeg = New MapLineSegment(Me)
		dlat = Distance / (68.703 + ((tSeg.Point1.Y + tSeg.Point2.Y) / 2) * 0.695 / 90)
		dlon = Distance / (System.Math.Cos((tSeg.Point1.Y + tSeg.Point2.Y) / 2 * Math.PI / 180) * 69.172)
		' Vertical and horizontal segments get a plain box dlon or dlat out on each side. Without
		' Rounded, the box also extends past both ends. The swap makes Point1 the smaller
		' coordinate so the corner signs hold.
		If Me.Point1.X = Me.Point2.X Then
			'If vertical
			If tSeg.Point1.Y > tSeg.Point2.Y Then
				' swap the end points if 1 is greater than 2
				Dim tMP As MapPoint
				tMP = New MapPoint(tSeg.Point1)
				tSeg.Point1 = tSeg.Point2
				tSeg.Point2 = tMP
			End If
			tmppolypts.Add(New MapPoint(tSeg.Point1.X - dlon, tSeg.Point2.Y + IIf(Rounded, 0, dlat)))
			tmppolypts.Add(New MapPoint(tSeg.Point2.X + dlon, tSeg.Point2.Y + IIf(Rounded, 0, dlat)))
			tmppolypts.Add(New MapPoint(tSeg.Point2.X + dlon, tSeg.Point1.Y - IIf(Rounded, 0, dlat)))
			tmppolypts.Add(New MapPoint(tSeg.Point1.X - dlon, tSeg.Point1.Y - IIf(Rounded, 0, dlat)))
		ElseIf Me.Point1.Y = Me.Point2.Y Then
			'If Line is Horizontal
			If tSeg.Point1.X > tSeg.Point2.X Then
				' swap the end points if 1 is greater than 2
				Dim tMP As New MapPoint(tSeg.Point1)
				tSeg.Point1 = tSeg.Point2
				tSeg.Point2 = tMP
			End If
			tmppolypts.Add(New MapPoint(tSeg.Point1.X - IIf(Rounded, 0, dlon), tSeg.Point1.Y - dlat))
			tmppolypts.Add(New MapPoint(tSeg.Point1.X - IIf(Rounded, 0, dlon), tSeg.Point2.Y + dlat))
			tmppolypts.Add(New MapPoint(tSeg.Point2.X + IIf(Rounded, 0, dlon), tSeg.Point2.Y + dlat))
			tmppolypts.Add(New MapPoint(tSeg.Point2.X + IIf(Rounded, 0, dlon), tSeg.Point1.Y - dlat))
		Else
			'If Line is Not Horizontal or Vertical
			theta = Math.Atan((Me.Point2.Y - Me.Point1.Y) / (Me.Point2.X - Me.Point1.X))
			thetaPerpendicular = theta - (Math.PI / 2)
			If tSeg.Point1.X > tSeg.Point2.X Then
				' swap the end points if 1 is greater than 2
				Dim tMP As MapPoint
				tMP = New MapPoint(tSeg.Point1)
				tSeg.Point1 = tSeg.Point2
				tSeg.Point2 = tMP
			End If
			' Atan gives theta in -π/2..π/2 after the endpoints are ordered by X. The ends are
			' first pushed out along the line (unless Rounded), then each end gets two corners
			' offset along the perpendicular. The sign pattern differs for falling and rising
			' lines so the four corners still run around the outline.
			If theta < 0 Then
				' for downward sloping line
				tSeg.Point1.X = tSeg.Point1.X - (System.Math.Abs(System.Math.Cos(theta)) * IIf(Rounded, 0, dlon))
				tSeg.Point1.Y = tSeg.Point1.Y + (System.Math.Abs(System.Math.Sin(theta)) * IIf(Rounded, 0, dlat))
				tSeg.Point2.X = tSeg.Point2.X + (System.Math.Abs(System.Math.Cos(theta)) * IIf(Rounded, 0, dlon))
				tSeg.Point2.Y = tSeg.Point2.Y - (System.Math.Abs(System.Math.Sin(theta)) * IIf(Rounded, 0, dlat))
				tmppolypts.Add(New MapPoint((tSeg.Point1.X - (System.Math.Abs(System.Math.Cos(thetaPerpendicular)) * dlon)), (tSeg.Point1.Y - (System.Math.Abs(System.Math.Sin(thetaPerpendicular)) * dlat))))
				tmppolypts.Add(New MapPoint((tSeg.Point1.X + (System.Math.Abs(System.Math.Cos(thetaPerpendicular)) * dlon)), (tSeg.Point1.Y + (System.Math.Abs(System.Math.Sin(thetaPerpendicular)) * dlat))))
				tmppolypts.Add(New MapPoint((tSeg.Point2.X + (System.Math.Abs(System.Math.Cos(thetaPerpendicular)) * dlon)), (tSeg.Point2.Y + (System.Math.Abs(System.Math.Sin(thetaPerpendicular)) * dlat))))
				tmppolypts.Add(New MapPoint((tSeg.Point2.X - (System.Math.Abs(System.Math.Cos(thetaPerpendicular)) * dlon)), (tSeg.Point2.Y - (System.Math.Abs(System.Math.Sin(thetaPerpendicular)) * dlat))))
			Else
				' for upward sloping line
				tSeg.Point1.X = tSeg.Point1.X - (System.Math.Abs(System.Math.Cos(theta)) * IIf(Rounded, 0, dlon))
				tSeg.Point1.Y = tSeg.Point1.Y - (System.Math.Abs(System.Math.Sin(theta)) * IIf(Rounded, 0, dlat))
				tSeg.Point2.X = tSeg.Point2.X + (System.Math.Abs(System.Math.Cos(theta)) * IIf(Rounded, 0, dlon))
				tSeg.Point2.Y = tSeg.Point2.Y + (System.Math.Abs(System.Math.Sin(theta)) * IIf(Rounded, 0, dlat))
				tmppolypts.Add(New MapPoint((tSeg.Point1.X + (System.Math.Abs(System.Math.Cos(thetaPerpendicular)) * dlon)), (tSeg.Point1.Y - (System.Math.Abs(System.Math.Sin(thetaPerpendicular)) * dlat))))
				tmppolypts.Add(New MapPoint((tSeg.Point1.X - (System.Math.Abs(System.Math.Cos(thetaPerpendicular)) * dlon)), (tSeg.Point1.Y + (System.Math.Abs(System.Math.Sin(thetaPerpendicular)) * dlat))))
				tmppolypts.Add(New MapPoint((tSeg.Point2.X - (System.Math.Abs(System.Math.Cos(thetaPerpendicular)) * dlon)), (tSeg.Point2.Y + (System.Math.Abs(System.Math.Sin(thetaPerpendicular)) * dlat))))
				tmppolypts.Add(New MapPoint((tSeg.Point2.X + (System.Math.Abs(System.Math.Cos(thetaPerpendicular)) * dlon)), (tSeg.Point2.Y - (System.Math.Abs(System.Math.Sin(thetaPerpendicular)) * dlat))))
			End If
		End If
		' With Rounded the ends were not extended, so the midpoint of corners 0 and 1 and the
		' midpoint of corners 2 and 3 are the segment's two ends. A half-ellipse of radii dlon and
		' dlat, in 10-degree steps, is traced around each end, and the arcs replace the box
		' corners.
		If Rounded Then
			' add points to form a semicircle at the endpoints of the line
			Dim tPt1 As MapPoint
			Dim tmppolypts2 As New MapPoints
			' first add lower half of the first 
			tPt1 = New MapPoint(tmppolypts.Points(0).X + ((tmppolypts.Points(1).X - tmppolypts.Points(0).X) / 2), tmppolypts.Points(0).Y + ((tmppolypts.Points(1).Y - tmppolypts.Points(0).Y) / 2))
			theta = Math.Atan2(tmppolypts.Points(1).Y - tmppolypts.Points(0).Y, (tmppolypts.Points(1).X - tmppolypts.Points(0).X)) * 180 / Math.PI
			For tCount As Double = theta + 270 To theta + 90 Step -10
				tmppolypts2.Add(CircleDegreesToXY(tPt1, tCount, dlon, dlat))
			Next tCount
			' then add upper half of second point
			tPt1 = New MapPoint(tmppolypts.Points(2).X + ((tmppolypts.Points(3).X - tmppolypts.Points(2).X) / 2), tmppolypts.Points(2).Y + ((tmppolypts.Points(3).Y - tmppolypts.Points(2).Y) / 2))
			theta = Math.Atan2(tmppolypts.Points(3).Y - tmppolypts.Points(2).Y, (tmppolypts.Points(3).X - tmppolypts.Points(2).X)) * 180 / Math.PI
			For tCount As Double = theta - 90 To theta - 270 Step -10
				tmppolypts2.Add(CircleDegreesToXY(tPt1, tCount, dlon, dlat))
			Next tCount
			tmppolypts = tmppolypts2
		End If
		'Return the buffer polygon
		Return New MapPoly(New MapParts(tmppolypts))
    End Function

	''' <summary>
	''' Since -sin(-d) = sin d and sin(90+d) = cos d, this gives X = Center.X + sin(degree)*radiusx
	''' and Y = Center.Y - cos(degree)*radiusy. So 0 degrees is directly below the center, and 90
	''' degrees is (Center.X + radiusx, Center.Y).
	''' </summary>
	Private Function CircleDegreesToXY(ByVal Center As MapPoint, ByVal degree As Double, ByVal radiusx As Double, ByVal radiusy As Double) As MapPoint
		Dim newPt As New MapPoint
		newPt.X = Center.X - (Math.Sin(-degree * Math.PI / 180) * radiusx)
		newPt.Y = Center.Y - (Math.Sin((90 + degree) * Math.PI / 180) * radiusy)
		CircleDegreesToXY = newPt
	End Function

	''' <summary>
	''' p1 and p2 are opposite corners of the clip box. t0 and t1 are positions along Me, 0 at
	''' Point1 and 1 at Point2, and are not limited to 0..1. A vertical Me is clipped on Y only and
	''' a horizontal one on X only. A diagonal one whose X and Y positions do not overlap gives
	''' Nothing.
	''' </summary>
	Public Function ClipLine(ByVal p1 As MapPoint, ByVal p2 As MapPoint) As MapLineSegment
		Dim t0, t1 As Double
		' Liang-Barsky style clipping
		'
		If Me.Point1.Equals(Me.Point2) Then
			' A zero-length segment is returned as a copy without any clipping, even when it lies
			' outside the box.
			ClipLine = New MapLineSegment(Me)
			Exit Function
		End If
		'
		If Me.Point2.X = Me.Point1.X Then
			' vertical
			t0 = (p1.Y - Me.Point1.Y) / (Me.Point2.Y - Me.Point1.Y)
            t1 = (p2.Y - Me.Point1.Y) / (Me.Point2.Y - Me.Point1.Y)
        Else
            ' t0 and t1 are where Me's line crosses the box's X edges. For a diagonal, the X and Y
            ' intervals are intersected. For example, Me (0,0)-(10,10) with a box from (2,3) to
            ' (5,8) gives X 0.2..0.5 and Y 0.3..0.8, so t is 0.3..0.5, producing (3,3)-(5,5).
            t0 = (p1.X - Me.Point1.X) / (Me.Point2.X - Me.Point1.X)
            t1 = (p2.X - Me.Point1.X) / (Me.Point2.X - Me.Point1.X)
            If Me.Point2.Y <> Me.Point1.Y Then
                ' non horizontal line
                Dim y1 As Double = (p1.Y - Me.Point1.Y) / (Me.Point2.Y - Me.Point1.Y)
                Dim y2 As Double = (p2.Y - Me.Point1.Y) / (Me.Point2.Y - Me.Point1.Y)
                Dim t0y1 As Double = System.Math.Max(System.Math.Min(t0, t1), System.Math.Min(y1, y2))
                t1 = System.Math.Min(System.Math.Max(t0, t1), System.Math.Max(y1, y2))
                t0 = t0y1
                If t0 > t1 Then
                    Return Nothing
                End If
            End If
		End If
		' In the vertical and horizontal cases t0 and t1 keep the order of p1 and p2 without
		' sorting, so the result can run opposite to Me.
		ClipLine = New MapLineSegment(New MapPoint(Me.Point1.X + (t0 * (Me.Point2.X - Me.Point1.X)), Me.Point1.Y + (t0 * (Me.Point2.Y - Me.Point1.Y))), New MapPoint(Me.Point1.X + (t1 * (Me.Point2.X - Me.Point1.X)), Me.Point1.Y + (t1 * (Me.Point2.Y - Me.Point1.Y))))
	End Function

    Public Function MidPoint() As MapPoint

        Return New MapPoint((Me.Point1.X + Me.Point2.X) / 2, (Me.Point1.Y + Me.Point2.Y) / 2)
    End Function
End Class

''' <summary>
''' Height and Width use Abs, but Center, Add, intersect and Contains rely on Top &gt;= Bottom and
''' Right &gt;= Left.
''' </summary>
Public Class MapRect
    Public Name As String
    Public Top As Double
    Public Bottom As Double
    Public Left As Double
    Public Right As Double

    Public Sub New()

    End Sub

    Public Sub New(ByVal UpperLeft As MapPoint, ByVal LowerRight As MapPoint, Optional ByVal Named As String = "")

        Me.Top = UpperLeft.Y
        Me.Bottom = LowerRight.Y
        Me.Left = UpperLeft.X
        Me.Right = LowerRight.X
        Me.Name = Named
    End Sub

    ''' <summary>
    ''' Pixel values are stored directly as coordinates, with no conversion. The next overload
    ''' converts through MapCoords.
    ''' </summary>
    Public Sub New(ByVal UpperLeft As System.Drawing.Point, ByVal LowerRight As System.Drawing.Point, Optional ByVal Named As String = "")

        Me.Top = UpperLeft.Y
        Me.Bottom = LowerRight.Y
        Me.Left = UpperLeft.X
        Me.Right = LowerRight.X
        Me.Name = Named
    End Sub

    Public Sub New(ByVal UpperLeft As System.Drawing.Point, ByVal LowerRight As System.Drawing.Point, ByVal MapCoords As MapCoordinates, Optional ByVal Named As String = "")

        Dim tUpper As MapPoint
        Dim tLower As MapPoint
        tUpper = New MapPoint(UpperLeft, MapCoords)
        tLower = New MapPoint(LowerRight, MapCoords)
        Me.Top = tUpper.Y
        Me.Bottom = tLower.Y
        Me.Left = tUpper.X
        Me.Right = tLower.X
        Me.Name = Named
    End Sub

    Public Sub New(ByVal TopPt As Double, ByVal BottomPt As Double, ByVal LeftPt As Double, ByVal RightPt As Double, Optional ByVal Named As String = "")

        Me.Top = TopPt
        Me.Bottom = BottomPt
        Me.Left = LeftPt
        Me.Right = RightPt
        Me.Name = Named
    End Sub

    Public Sub New(ByVal rect As MapRect)

        Me.Top = rect.Top
        Me.Bottom = rect.Bottom
        Me.Left = rect.Left
        Me.Right = rect.Right
        Me.Name = rect.Name
    End Sub

    Public Function Height() As Double

        Return System.Math.Abs(Me.Top - Me.Bottom)
    End Function

    ''' <summary>
    ''' Measured down the Left edge. WidthInMiles measures along the Top edge instead.
    ''' </summary>
    Public Function HeightInMiles() As Double

        Dim tMapPoint As MapPoint = New MapPoint(Me.Left, Me.Top)

        Return tMapPoint.DistanceToInMiles(New MapPoint(Me.Left, Me.Bottom))
    End Function

    Public Function Width() As Double

        Return System.Math.Abs(Me.Right - Me.Left)
    End Function

    Public Function WidthInMiles() As Double

        Dim tMapPoint As MapPoint = New MapPoint(Me.Left, Me.Top)

        Return tMapPoint.DistanceToInMiles(New MapPoint(Me.Right, Me.Top))
    End Function

    ''' <summary>
    ''' Doubles joined with &amp; are formatted in the current culture, unlike
    ''' MapLineSegment.ToString, which uses invariant culture.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return Me.Top & "," & Me.Bottom & "," & Me.Left & "," & Me.Right
    End Function

    Public Sub FromString(ByVal s As String)

        Dim strpts() As String

        strpts = s.Split(",")
        Me.Top = Val(strpts(0))
        Me.Bottom = Val(strpts(1))
        Me.Left = Val(strpts(2))
        Me.Right = Val(strpts(3))
    End Sub

    ''' <summary>
    ''' The ring runs bottom-left, top-left, top-right, bottom-right and is not closed by repeating
    ''' the first point.
    ''' </summary>
    Public Function ToPolygon() As MapPoly

        Dim parts As MapParts
		Dim pts As MapPoints
		pts = New MapPoints
		pts.Add(New MapPoint(Me.Left, Me.Bottom))
		pts.Add(New MapPoint(Me.Left, Me.Top))
		pts.Add(New MapPoint(Me.Right, Me.Top))
		pts.Add(New MapPoint(Me.Right, Me.Bottom))
		parts = New MapParts(pts)
		Return New MapPoly(parts)
    End Function

    ''' <summary>
    ''' Adds half of each absolute span to Left and Bottom. For example, Left 2, Right 6, Top 5 and
    ''' Bottom 1 give (4,3).
    ''' </summary>
    Public Function Center() As MapPoint

      Return New MapPoint((System.Math.Abs(Me.Left - Me.Right) / 2) + Me.Left, (System.Math.Abs(Me.Top - Me.Bottom) / 2) + Me.Bottom)
    End Function

    Public Function TopLeft() As MapPoint

        Return New MapPoint(Me.Left, Me.Top)
    End Function

    Public Function BottomRight() As MapPoint

        Return New MapPoint(Me.Right, Me.Bottom)
    End Function

    ''' <summary>
    ''' Returns a new union rectangle that keeps Me's Name, and Me is unchanged. For example, (T5,
    ''' B1, L2, R6) added to (T8, B3, L0, R4) gives (T8, B1, L0, R6).
    ''' </summary>
    Public Function Add(ByVal rect As MapRect) As MapRect

        Dim temprect As MapRect

        temprect = New MapRect(Me.TopLeft(), Me.BottomRight(), Me.Name)
        If rect.Left < temprect.Left Then
			temprect.Left = rect.Left
        End If
		If rect.Right > temprect.Right Then
			temprect.Right = rect.Right
		End If
		If rect.Top > temprect.Top Then
			temprect.Top = rect.Top
		End If
		If rect.Bottom < temprect.Bottom Then
			temprect.Bottom = rect.Bottom
		End If
		Return temprect
    End Function

    ''' <summary>
    ''' The strict comparisons make shared edges count as intersecting. For example, Me.Right = 5
    ''' and rect.Left = 5 returns True.
    ''' </summary>
    Public Function intersect(ByVal rect As MapRect) As Boolean

		Return Not (Me.Left > rect.Right Or Me.Right < rect.Left Or Me.Top < rect.Bottom Or Me.Bottom > rect.Top)
    End Function

    ''' <summary>
    ''' Inclusive on all four sides, so a rectangle contains an identical rectangle.
    ''' </summary>
    Public Function Contains(ByVal rect As MapRect) As Boolean

		Return Me.Bottom <= rect.Bottom And Me.Top >= rect.Top And Me.Left <= rect.Left And Me.Right >= rect.Right
    End Function
End Class

End Namespace
