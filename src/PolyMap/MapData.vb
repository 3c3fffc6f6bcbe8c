Imports TicketSearch.PolyMap

Namespace PolyMap
    'Holds the extents and the transformation for the Mapping Environment
    Public Class MapCoordinates
        Public Top As Double, Bottom As Double  'Minimum and maximum y-values
        Public Left As Double, Right As Double  'Minimum and maximum x-values
        Public XtoLon As Double                 'Number of Unit coordinates to one horizontal pixel
        Public YtoLat As Double                 'Number of Unit coordinates to one vertical pixel
        Public Sub New()
        End Sub
        Public Sub New(ByVal TopCoord As Double, ByVal BottomCoord As Double, ByVal LeftCoord As Double, ByVal RightCoord As Double, ByVal XtoLonVal As Double, ByVal YtoLatVal As Double)
            'Parametrized Constructor
            Top = TopCoord : Bottom = BottomCoord : Left = LeftCoord : Right = RightCoord
            XtoLon = XtoLonVal
            YtoLat = YtoLatVal
        End Sub
        Public ReadOnly Property Height() As Double
            Get
                Return Math.Abs(Top - Bottom)
            End Get
        End Property
        Public ReadOnly Property Width() As Double
            Get
                Return Math.Abs(Right - Left)
            End Get
        End Property
        Public ReadOnly Property CenterX() As Double
            Get
                Return (Left + Right) / 2
            End Get
        End Property
        Public ReadOnly Property CenterY() As Double
            Get
                Return (Bottom + Top) / 2
            End Get
        End Property
        Public Function ToRectangle() As MapRect
            Return New MapRect(Top, Bottom, Left, Right)
        End Function
        Public Function ToPolygon() As MapPoly
            Dim Rect As New MapRect(Top, Bottom, Left, Right)
            Return Rect.ToPolygon()
        End Function
        ''' <summary>
        ''' Pixel conversions assume Left is the smallest x and Top the largest y, because screen y
        ''' grows downward. XtoLon and YtoLat must be nonzero. Results are narrowed to Single.
        ''' </summary>
        Public Function LonToXpix(ByVal lon As Double) As Single
            Return (lon - Left) / XtoLon
        End Function
        Public Function LatToYpix(ByVal lat As Double) As Single
            Return (Top - lat) / YtoLat
        End Function
        Public Function XpixToLon(ByVal xpix As Double) As Single
            Return Left + xpix * XtoLon
        End Function
        Public Function YpixToLat(ByVal ypix As Double) As Single
            Return Top - ypix * YtoLat
        End Function
        ''' <summary>
        ''' Returns "degrees;minutes;seconds;rest", where the last field is the leftover fraction in
        ''' degrees, not in seconds. Only the degrees field carries the sign. Example: 12.5125 gives
        ''' 12;30;45 plus a rounding residue near 0.
        ''' </summary>
        Public Function DegreesToDDMMSS(ByVal coord As Double) As String
            Dim Degrees As Integer, Arcmin As Single
            Dim Min As Integer, Sec As Integer
            Dim AbsCoord As Double = Math.Abs(coord)
            Degrees = Int(AbsCoord)
            Min = Int((AbsCoord - Degrees) * 60)
            Sec = Int((AbsCoord - Degrees - Min / 60) * 3600)
            Arcmin = AbsCoord - Degrees - Min / 60 - Sec / 3600
            Degrees = Degrees * System.Math.Sign(coord)
            Return If(coord < 0 AndAlso Degrees = 0, "-", "") & Degrees & ";" & Min & ";" & Sec & ";" & Arcmin
        End Function
        ''' <summary>
        ''' Expects exactly four ';' fields and returns 0 otherwise. The last field is added as
        ''' degrees, which matches DegreesToDDMMSS. The sign is taken only from the degrees field.
        ''' </summary>
        Public Function DDMMSStoDegrees(ByVal coord As String) As Double
            Dim Degrees As Integer
            Dim Parts() As String = coord.Split(New Char() {";"c})
            If Parts.Length <> 4 Then Return 0
            Degrees = CInt(Parts(0))
            If Degrees < 0 OrElse Parts(0).Trim().StartsWith("-") Then
                Return -(Math.Abs(Degrees) + CDbl(Parts(1)) / 60 + CDbl(Parts(2)) / 3600 + CDbl(Parts(3)))
            Else
                Return CDbl(Degrees) + CDbl(Parts(1)) / 60 + CDbl(Parts(2)) / 3600 + CDbl(Parts(3))
            End If
        End Function
    End Class
    Public Class MapPoint
        Public Name As String
        Public X As Double
        Public Y As Double
        Public Brush As System.Drawing.Brush
        Const SMI_per_NMI As Double = 1.1507794 'Statute (US) Miles per Nautical Mile
        Const SMI_per_KM As Double = 0.62137119 'Statute (US) Miles per Kilometer
        Const Radius_of_Earth_KM As Integer = 6371
        Const Radius_of_Earth_MI As Double = Radius_of_Earth_KM * SMI_per_KM

        Public Sub New()
            'Defualt constructor
        End Sub
        ''' <summary>
        ''' A Nothing point leaves X and Y at 0. Brush is not copied.
        ''' </summary>
        Public Sub New(ByVal Point As MapPoint, Optional ByVal Named As String = "")
            'Copy constructor
            'Copies Existing point to a new instance
            If Point Is Nothing = True Then Exit Sub
            X = Point.X : Y = Point.Y
            Name = Point.Name
        End Sub
        ''' <summary>
        ''' The text before the first comma becomes the name and the rest is parsed as X,Y. With no
        ''' comma, Substring(0, -1) throws.
        ''' </summary>
        Public Sub New(ByVal LanletraData As String)
            'Parametrized Constructor for Lanletra data format type of newtinpointname,X,Y
            FromString(LanletraData.Substring(LanletraData.IndexOf(",") + 1))
            Name = LanletraData.Substring(0, LanletraData.IndexOf(","))
        End Sub
        Public Sub New(ByVal Point As String, ByVal Named As String)
            'Parametrized Constructor for X,Y
            FromString(Point)
            Name = Named
        End Sub
        Public Sub New(ByVal Xcoord As Double, ByVal Ycoord As Double, Optional ByVal Named As String = "")
            'Parametrized Constructor
            X = Xcoord : Y = Ycoord
            Name = Named
        End Sub
        Public Sub New(ByVal Xpix As Integer, ByVal YPix As Integer, ByVal MapCoord As MapCoordinates, Optional ByVal Named As String = "")
            'Parametrized Constructor. Transforms X and Y Pixels into Map Coordinates
            X = MapCoord.XpixToLon(Xpix)
            Y = MapCoord.YpixToLat(YPix)
            Name = Named
        End Sub
        Public Sub New(ByVal Point As System.Drawing.Point, ByVal MapCoord As MapCoordinates, Optional ByVal Named As String = "")
            'Parametrized Constructor. Transforms Screen Coordinates into Map Coordinates
            X = MapCoord.XpixToLon(Point.X)
            Y = MapCoord.YpixToLat(Point.Y)
            Name = Named
        End Sub

        ''' <summary>
        ''' This overloads rather than overrides Object.Equals, so collections and Object.Equals
        ''' still compare references. Both coordinates must match exactly.
        ''' </summary>
        Public Function Equals(ByVal Point As MapPoint) As Boolean
            'Checks is one point is equal to another
            Return X = Point.X And Y = Point.Y
        End Function
        Public Function Equals(ByVal Point As MapPoint, ByVal Tol As Double) As Boolean
            'Checks is one point is equal to another given a tolerance
            Return DistanceTo(Point) <= Tol
        End Function
        ''' <summary>
        ''' Copies only the coordinates and leaves Name and Brush unchanged.
        ''' </summary>
        Public Sub Copy(ByVal Point As MapPoint)
            'Copies an existing point to the itself
            X = Point.X : Y = Point.Y
        End Sub
        Public Function DistanceTo(ByVal Point As MapPoint) As Double
            'Computes the distance between current point and another point
            Return Math.Sqrt((X - Point.X) ^ 2.0# + (Y - Point.Y) ^ 2.0#)
        End Function
        ''' <summary>
        ''' Flat-earth approximation. A degree of longitude is 69.172 miles times the cosine of the
        ''' mean latitude, and a degree of latitude is 68.703 miles growing by 0.695 toward 90. Both
        ''' points are reduced to absolute values first. Example: two points on the equator one
        ''' degree of longitude apart are 69.172 miles apart.
        ''' </summary>
        Public Function DistanceToInMiles(ByVal Point As MapPoint) As Double
            'Computes the distance between current point and another point
            Dim xdistance As Double = 0.0
            Dim ydistance As Double = 0.0
            Dim BLat As Double = 0.0, BLon As Double = 0.0
            Dim CLat As Double = 0.0, CLon As Double = 0.0  'inputs: starting point, and second point

            BLat = System.Math.Abs(Y) : BLon = System.Math.Abs(X)
            CLat = System.Math.Abs(Point.Y) : CLon = System.Math.Abs(Point.X)
            xdistance = Math.Abs(BLon - CLon) * Math.Cos((BLat + CLat) / 2 * Math.PI / 180) * 69.172
            ydistance = Math.Abs(BLat - CLat) * (68.703 + (BLat + CLat) / 2 * 0.695 / 90)
            Return Math.Sqrt(xdistance ^ 2.0# + ydistance ^ 2.0#)
        End Function
        Public Overrides Function ToString() As String
            Return X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Y.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End Function
        ''' <summary>
        ''' Val reads only '.' as the decimal point and gives 0 for text that is not numeric. A
        ''' string without a comma throws on PointString(1).
        ''' </summary>
        Public Sub FromString(ByVal Point As String)
            'Converts a string in X,Y format to the X, Y Point
            Dim PointString() As String = Point.Split(",")
            X = Val(PointString(0))
            Y = Val(PointString(1))
        End Sub
        Public Function DistanceTo(ByVal Line As MapLineSegment) As Double
            Return DistanceTo(NearestPointOnLine(Line))
        End Function
        Public Function DistanceToInMiles(ByVal Line As MapLineSegment) As Double
            Return DistanceToInMiles(NearestPointOnLine(Line))
        End Function
        Public Function NearestPointOnLine(ByVal Line As MapLineSegment) As MapPoint
            Dim LinDist As Double = 0.0
            Dim Projection As Double = 0.0
            Dim Pdist1 As Double = 0.0
            Dim Pdist2 As Double = 0.0
            LinDist = Math.Sqrt((Line.X1 - Line.X2) ^ 2.0# + (Line.Y1 - Line.Y2) ^ 2.0#)
            If LinDist > 0.0 Then Projection = ((X - Line.X1) * (Line.X2 - Line.X1) + (Y - Line.Y1) * (Line.Y2 - Line.Y1)) / LinDist ^ 2.0# Else Projection = 1.0
            If Projection > 0.0 And Projection < 1.0 Then Return New MapPoint(Line.X1 + Projection * (Line.X2 - Line.X1), Line.Y1 + Projection * (Line.Y2 - Line.Y1))
            Pdist1 = DistanceTo(Line.Point1) : Pdist2 = DistanceTo(Line.Point2)
            If Pdist1 < Pdist2 Then Return New MapPoint(Line.X1, Line.Y1) Else Return New MapPoint(Line.X2, Line.Y2)
        End Function
        Public Function DistanceTo(ByVal Polygon As MapPoly) As Double
            Return Polygon.DistanceTo(Me)
        End Function
        Public Function DistanceToInMiles(ByVal Polygon As MapPoly) As Double
            Return Polygon.DistanceToInMiles(Me)
        End Function
        Public Function DistanceTo(ByVal Line As MapLine) As Double
            Return Line.DistanceTo(Me)
        End Function
        Public Function DistanceToInMiles(ByVal Line As MapLine) As Double
            Return Line.DistanceToInMiles(Me)
        End Function

        Public Function Buffer(ByVal Distance As Double, Optional ByVal AsCircle As Boolean = False) As MapPoly
            'Computes a buffer polygon for the current point that extends in all 4 directions
            'by the set number of miles. If AsCircle is true then the function creates the buffer in a
            'circular manner. Otherwise, it will be built as a rectangle.
            'The function returns a polygon with the extent of the buffer.
            Dim XLength As Double, YLength As Double, Points As MapPoints
            ' Converts the distance in miles to degrees using the same per-degree factors as
            ' DistanceToInMiles. Example: at Y = 0, one mile is about 0.01456 degrees in Y and
            ' 0.01446 in X. The cosine reaches zero at Y = 90.
            If AsCircle = False Then
                'Build a rectangular extent that circumscribes around the circle
                YLength = Distance / (68.703 + Y * 0.695 / 90) : XLength = Distance / (Math.Cos(Y * Math.PI / 180) * 69.172)
                Points = New MapPoints
                Points.Add(New MapPoint(X - XLength, Y - YLength))
                Points.Add(New MapPoint(X - XLength, Y + YLength))
                Points.Add(New MapPoint(X + XLength, Y + YLength))
                Points.Add(New MapPoint(X + XLength, Y - YLength))
                Return New MapPoly(New MapParts(Points))
            Else
                'Build and return a MapPoly object that represents a circle centered on the current location
                'with a radius equal to "Distance".
                Dim BufferPoly As New MapPoly
                Return BufferPoly.Circle(Me, Distance, Distance, 36)
            End If
        End Function

        Public Function ToPointF() As System.Drawing.PointF
            ToPointF.X = X : ToPointF.Y = Y
        End Function
        ''' <summary>
        ''' Repeats the LonToXpix and LatToYpix formulas in full precision, so any change must be
        ''' made in both places.
        ''' </summary>
        Public Function ToPixPointF(ByVal MapCoord As MapCoordinates) As System.Drawing.PointF
            ToPixPointF.X = (X - MapCoord.Left) / MapCoord.XtoLon
            ToPixPointF.Y = (MapCoord.Top - Y) / MapCoord.YtoLat
        End Function
        Public Function Offset(ByVal XOffSet As Double, ByVal YOffSet As Double) As MapPoint
            Return New MapPoint(X + XOffSet, Y + YOffSet)
        End Function
        ''' <summary>
        ''' Row-vector affine form, [X Y 1] times a 3x2 matrix, where row 2 holds the translation.
        ''' </summary>
        Public Function Transform(ByVal T As Transforms) As MapPoint
            Dim P As New MapPoint
            P.X = X * T.Matrix(0, 0) + Y * T.Matrix(1, 0) + T.Matrix(2, 0)
            P.Y = X * T.Matrix(0, 1) + Y * T.Matrix(1, 1) + T.Matrix(2, 1)
            Return P
        End Function
        Private Function degrees_to_radians(ByVal d As Double)
            Return d * Math.PI / 180.0
        End Function
        Private Function radians_to_degrees(ByVal r As Double)
            Return r * 180.0 / Math.PI
        End Function
        ''' <summary>
        ''' Spherical law of cosines, at 69.046764 miles per degree of arc. Example: one degree of
        ''' longitude along the equator returns 69.046764.
        ''' </summary>
        Public Function GreatCircleDistance(ByVal Point As MapPoint) As Double
            Dim phi1, phi2, dtheta As Double
            phi1 = degrees_to_radians(Y)
            phi2 = degrees_to_radians(Point.Y)
            dtheta = degrees_to_radians(X - Point.X)
            Return 69.046764 * radians_to_degrees(System.Math.Acos(System.Math.Min(1.0, System.Math.Max(-1.0, System.Math.Sin(phi1) * System.Math.Sin(phi2) + System.Math.Cos(phi1) * System.Math.Cos(phi2) * System.Math.Cos(dtheta)))))
        End Function
        ''' <summary>
        ''' The radius is 6371 * 0.62137119, about 3958.76 miles, so about 69.09 miles moves one
        ''' degree.
        ''' </summary>
        Public Function CoordsGreatCircleMoveNS(ByVal milesN As Double) As MapPoint
            Return New MapPoint(X, Y + milesN * 180.0 / (Radius_of_Earth_MI * Math.PI))
        End Function
        ''' <summary>
        ''' A positive argument increases X. The degree size shrinks with the cosine of Y, so the
        ''' move grows without bound near the poles.
        ''' </summary>
        Public Function CoordsGreatCircleMoveEW(ByVal milesW As Double) As MapPoint
            Return New MapPoint(Me.X + 180.0 * milesW / (Radius_of_Earth_MI * Math.PI * System.Math.Cos(degrees_to_radians(Y))), Me.Y)
        End Function
        ''' <summary>
        ''' Adding 0.000001 to both deltas keeps k finite when the latitudes are equal. Dividing by
        ''' the cosine of the arctangent works out to about the square root of lM squared plus
        ''' (111.08956 * cosLC * dlon) squared, in km, and the result is then converted to statute
        ''' miles.
        ''' </summary>
        Public Function SpheroidalDistanceAU(ByVal Point As MapPoint) As Double
            Dim dlat As Double = Point.Y - Y
            Dim dlon As Double = Point.X - X
            Dim lM As Double = 111.08956 * (dlat + 0.000001)
            Dim cosLC As Double = System.Math.Cos(degrees_to_radians(Y + dlat / 2.0))
            Dim k As Double = (dlon + 0.000001) / (dlat + 0.000001)
            Dim lR As Double = lM / System.Math.Cos(System.Math.Atan(cosLC * k))
            Return System.Math.Abs(lR * SMI_per_KM)
        End Function
        Public Function SameSide(ByVal p2 As MapPoint, ByVal l1 As MapPoint, ByVal l2 As MapPoint) As Boolean
            'Helper function that returns True if Current point is on the same side of
            'a line as p2. Returns True when current point is on the line
            Return SameSide(p2, l1, l2, True)
        End Function
        Public Function SameSide(ByVal p2 As MapPoint, ByVal l1 As MapPoint, ByVal l2 As MapPoint, ByVal trueifonline As Boolean) As Boolean
            'Helper function that returns True if Current point is on the same side of
            'a line as p2. Returns True when current point is on the line if trueifonline is set to True
            If trueifonline Then
                ' Multiplies the two cross products. A non-negative product means both points are
                ' on the same side, or at least one lies on the line.
                Return ((X - l1.X) * (l2.Y - l1.Y) - (l2.X - l1.X) * (Y - l1.Y)) * ((p2.X - l1.X) * (l2.Y - l1.Y) - (l2.X - l1.X) * (p2.Y - l1.Y)) >= 0
            Else
                ' A point exactly on the line gives a zero product, so it returns False here.
                Return ((X - l1.X) * (l2.Y - l1.Y) - (l2.X - l1.X) * (Y - l1.Y)) * ((p2.X - l1.X) * (l2.Y - l1.Y) - (l2.X - l1.X) * (p2.Y - l1.Y)) > 0
            End If
        End Function
        ''' <summary>
        ''' With MapCoords, the single-point extent is returned in pixels instead of map units.
        ''' </summary>
        Public Function Extent(Optional ByVal MapCoords As MapCoordinates = Nothing) As MapRect
            Extent = New MapRect(Y, Y, X, X)
            If MapCoords Is Nothing = False Then
                Dim Point As New MapPoint(Extent.TopLeft)
                Extent.Top = Point.ToPixPointF(MapCoords).Y
                Extent.Left = Point.ToPixPointF(MapCoords).X
                Point = New MapPoint(Extent.BottomRight)
                Extent.Bottom = Point.ToPixPointF(MapCoords).Y
                Extent.Right = Point.ToPixPointF(MapCoords).X
            End If
        End Function
    End Class
End Namespace
