#Region "Namespace TicketSearch.PolyMap"

Namespace PolyMap
#Region "Public Class MapGrid"

    Public Class MapGrid

#Region "MapPoint methods"

#Region "   Get_Grid"

        ''' <summary>
        ''' Cells are 1/240 degree (15 seconds) square, so one row around the globe holds 360 * 240
        ''' = 86400 cells. Negative X is wrapped into 0-360 and the column is 1-based. The row is
        ''' Int(|Y| * 240), and the whole number takes the sign of Y, with Y = 0 counted as
        ''' positive. Example: X = -1, Y = 1 gives column 359 * 240 + 1 = 86161 and row 240, so
        ''' 86161 + 240 * 86400 = 20822161. The largest row, 21600, keeps the result inside Integer
        ''' range.
        ''' </summary>
        Public Function Get_Grid(ByVal X As Double, ByVal Y As Double) As Integer
            '-- Returns an integer map number that corresponds to the point at X,Y

            Get_Grid = (Int(IIf(X < 0, 360 + X, X) * 240 + 1) + Int(Math.Abs(Y) * 240) * 86400) * IIf(Math.Sign(Y) = 0, 1, Math.Sign(Y))

        End Function

        Public Function Get_Grid(ByVal Point As MapPoint) As Integer
            Return Get_Grid(Point.X, Point.Y)
        End Function

#End Region

#Region "   Get_Gridlet"

        Public Function Get_Gridlet(ByVal Point As MapPoint, ByVal Gridlets As Integer) As Integer
            '-- Returns an integer number for a gridlet grid of a MapPoint.  Must be 10x10 or less

            Dim Grid As Integer = 0
            Dim Lat As Double = 0
            Dim Gridl As Double = 0
            Dim Row As Integer = 0
            Dim Col As Integer = 0

            ' 0.0041666 is one cell side, 1/240 degree. capPoint becomes the upper-left corner, so
            ' rows count down from the top and columns right from the left. The number is Row * 10
            ' + Col, so with Gridlets above 10 a column would collide with the next row. Example:
            ' Gridlets = 4 and a point 0.4 cell below the top and 0.3 cell from the left give Row
            ' 1, Col 1, gridlet 11.
            Lat = 0.004166666666666667#
            Gridl = Lat / Gridlets
            Grid = Get_Grid(Point)
            Dim capPoint As MapPoint
            capPoint = Get_Grid_Lower_Left(Grid)
            capPoint.Y = capPoint.Y + Lat

            Row = CInt(Int((capPoint.Y - Point.Y) / Gridl))
            Col = CInt(Int((Point.X - capPoint.X) / Gridl))

            Get_Gridlet = (Row * 10) + Col

        End Function

#End Region

#Region "   Get_Grid_Lower_Left"

        Public Function Get_Grid_Lower_Left(ByVal Curmap As Integer) As MapPoint
            '-- Returns a MapPoint that contains the literal coordinates of 
            '   the lower left hand corner of a quadrangle map whose
            '   internal number corresponds to the variable Curmap.

            Dim value As MapPoint = New MapPoint()
            ' Subtracting 1 undoes the 1-based column. Columns past 180 degrees are moved back to
            ' negative longitude, while exactly 180 stays +180. Example: 20822161 gives column
            ' offset 86160, and 86160 / 240 = 359, shifted to X = -1. For positive numbers the 1 is
            ' also removed before the row is taken: Int(20822160 / 86400) = 240 gives Y = 1.
            value.X = CDbl(IIf(((Math.Abs(Curmap) - 1) Mod 86400) / 240 > 180, ((Math.Abs(Curmap) - 1) Mod 86400) / 240 - 360, ((Math.Abs(Curmap) - 1) Mod 86400) / 240))
            value.Y = (Int((Curmap - Math.Max(Math.Sign(Curmap), 0)) / 86400)) / 240

            Get_Grid_Lower_Left = value
        End Function

#End Region

#Region "   Get_Gridlet_Lower_Left"

        Public Function Get_Gridlet_Lower_Left(ByVal Curmap As Integer, ByVal Gridlet As Integer, ByVal Gridlets As Integer) As MapPoint
            '-- Returns a MapPoint that contains the literal coordinates of 
            '   the lower left hand corner of a gridlet of a quadrangle map 
            '   whose internal number corresponds to the variable Curmap.

            Dim Lat As Double = 0
            Dim Gridl As Double = 0
            Dim Row As Integer = 0
            Dim Col As Integer = 0
            Dim Corner As MapPoint

            Lat = 0.004166666666666667#
            Gridl = Lat / Gridlets
            Corner = Get_Grid_Lower_Left(Curmap)
            Corner.Y = Corner.Y + Lat

            '-- Get the local row and column for the gridlet
            Row = CInt(Int(Gridlet / 10))
            Col = Gridlet Mod 10
            '-- Now translate the coordinates
            Corner.X = Corner.X + (Gridl * Col)
            ' Rows count down from the top edge, so the lower edge of row Row lies Row + 1 gridlet
            ' sides below it. Example: with Gridlets = 4, gridlet 11 has its lower-left corner one
            ' gridlet right of and two gridlets below the upper-left corner.
            Corner.Y = Corner.Y - (Gridl * (Row + 1))

            Get_Gridlet_Lower_Left = New MapPoint(Corner.X, Corner.Y, "")
        End Function

#End Region

#Region "   Get_Grid_Polygon"

        Public Function Get_Grid_Polygon(ByVal QmGrid As Integer) As MapPoly
            '-- Returns a polygon that corresponds to the quadrangle of a map 
            '   whose internal number corresponds to the variable QmGrid.

            Dim MapS As Double = 0.004166666666666667#
            Dim LlC As MapPoint = Get_Grid_Lower_Left(QmGrid)
            Dim pts As MapPoints = New MapPoints()
            ' Corners run lower-left, upper-left, upper-right, lower-right, without repeating the
            ' first point. Coordinates pass through CSng, so they keep only about seven
            ' significant digits.
            pts.Add(New MapPoint(CSng(LlC.X), CSng(LlC.Y), ""))
            pts.Add(New MapPoint(CSng(LlC.X), CSng(LlC.Y + MapS), ""))
            pts.Add(New MapPoint(CSng(LlC.X + MapS), CSng(LlC.Y + MapS), ""))
            pts.Add(New MapPoint(CSng(LlC.X + MapS), CSng(LlC.Y), ""))

            Dim Mappie As MapPoly = New MapPoly(New MapParts(pts, ""), "")
            Mappie.Name = GridFormat(QmGrid)

            Get_Grid_Polygon = Mappie
        End Function

        Public Function Get_Gridlet_Polygon(ByVal QmGrid As Integer, ByVal Gridlet As Integer, ByVal Gridlets As Integer) As MapPoly
            '-- Returns a polygon that corresponds to a gridlet of the quadrangle 
            '   of a map whose internal number corresponds to the variable QmGrid.

            Dim MapS As Double = 0.004166666666666667#
            Dim MapSsmall As Double
            MapSsmall = MapS / Gridlets
            Dim LlC As MapPoint = Get_Gridlet_Lower_Left(QmGrid, Gridlet, Gridlets)
            Dim pts As MapPoints = New MapPoints()
            pts.Add(New MapPoint(CSng(LlC.X), CSng(LlC.Y), ""))
            pts.Add(New MapPoint(CSng(LlC.X), CSng(LlC.Y + MapSsmall), ""))
            pts.Add(New MapPoint(CSng(LlC.X + MapSsmall), CSng(LlC.Y + MapSsmall), ""))
            pts.Add(New MapPoint(CSng(LlC.X + MapSsmall), CSng(LlC.Y), ""))

            Dim Mappie As MapPoly = New MapPoly(New MapParts(pts, ""), "")
            ' The name is the sheet code plus "-" and a two-digit gridlet number. GridUnformat
            ' strips exactly this three-character suffix.
            Mappie.Name = GridFormat(QmGrid) & "-" & Format(Gridlet, "00")

            Get_Gridlet_Polygon = Mappie
        End Function

#End Region

#Region "   GridFormat"

        Public Function GridFormat(ByVal QmGrid As Integer) As String
            '-- Given an internal map number, this function returns a string.  
            '   The string is an abbreviated map description that describes 
            '   the long-form name.

            Dim Lat As Double
            Dim iNX As Integer = 0
            Dim Min1 As Integer = 0
            Dim Sec1 As Integer = 0
            Dim ns As String
            Dim Ns2 As String
            Dim Corner As MapPoint

            Lat = 0.004166666666666667#
            Corner = Get_Grid_Lower_Left(CInt(Val(QmGrid)))
            ' The cell center is used, half a cell in from the corner, so the truncation to whole
            ' seconds below lands inside the cell rather than on an edge. Only the absolute
            ' longitude is kept, so the name carries no east/west sign, and GridUnformat reads
            ' every name as west longitude.
            Corner.X = Math.Abs(Corner.X + (Lat / 2))
            Corner.Y = Corner.Y + (Lat / 2)

            iNX = Int(Corner.Y)
            Sec1 = Int((Corner.Y - iNX) * 3600)
            Min1 = Int(Sec1 / 60)
            ' A minute holds four 15-second cells. The letter names the cell within the minute, D
            ' for seconds 0-14 up to A for 45-59.
            Sec1 = Sec1 - (Min1 * 60)
            'NSDaSa 
            Select Case Sec1
                Case 0 To 14
                    ns = "D"
                Case 15 To 29
                    ns = "C"
                Case 30 To 44
                    ns = "B"
                Case 45 To 59
                    ns = "A"
                Case Else
                    ns = "X"
            End Select
            ' Str leaves a leading space on positive numbers, hence Trim. Minutes are padded to
            ' two digits but degrees are not, which sets the name length. Example: the cell with
            ' lower-left corner Y = 40, X = -75 has center 40.0020833, -74.9979167, giving "4000D"
            ' then "7459A", so "4000D7459A".
            Ns2 = Trim(Str(iNX)) & Right("00" & Trim(Str(Min1)), 2) & ns
            'EWDaDaSaSa
            iNX = Int(Corner.X)
            Sec1 = Int((Corner.X - iNX) * 3600)
            Min1 = Int(Sec1 / 60)
            Sec1 = Sec1 - (Min1 * 60)
            Select Case Sec1
                Case 0 To 14
                    ns = "D"
                Case 15 To 29
                    ns = "C"
                Case 30 To 44
                    ns = "B"
                Case 45 To 59
                    ns = "A"
                Case Else
                    ns = "X"
            End Select
            GridFormat = _
             Ns2 & _
             Trim(Str(iNX)) & Right("00" & Trim(Str(Min1)), 2) & ns
        End Function

#End Region

#Region "   GridUnformat"

        Function GridUnformat(ByVal QMName As String) As Integer
            '-- Returns an internal map number given a map name in longform.
            Dim Gx As Double = 0
            Dim Ny As Double = 0
            Dim Lat As Double = 0.004166666666666667#
            Dim Lfcode As String

            '-- Get rid of a tacked on suffix, if it exists
            QMName = Trim(QMName)
            ' A gridlet suffix "-NN" is exactly three characters, so any name holding a "-" loses
            ' its last three.
            If InStr(QMName, "-") > 0 Then
                QMName = Left(QMName, Len(QMName) - 3)
            End If

            '-- Get north-south
            Ny = Val(Left(QMName, 2)) + (Val(Mid(QMName, 3, 2)) / 60)
            ' Letters map to cell centers: D is half a cell past the whole minute and A is three
            ' and a half cells past it, matching GridFormat. Latitude degrees are always read as
            ' two digits.
            Select Case Mid(QMName, 5, 1)
                Case "A"
                    Ny = Ny + (Lat * 3.5)
                Case "B"
                    Ny = Ny + (Lat * 2.5)
                Case "C"
                    Ny = Ny + (Lat * 1.5)
                Case "D"
                    Ny = Ny + (Lat * 0.5)
            End Select
            '-- Get the East-West
            If Len(QMName) = 10 Then
                ' A 10-character name has two-digit longitude degrees; any other length is read as
                ' three digits.
                Gx = -1 * (Val(Mid(QMName, 6, 2)) + (Val(Mid(QMName, 8, 2)) / 60))
            Else
                Gx = -1 * (Val(Mid(QMName, 6, 3)) + (Val(Mid(QMName, 9, 2)) / 60))
            End If
            Lfcode = Right(QMName, 1)
            Select Case Lfcode
                Case "A"
                    Gx = Gx - (Lat * 3.5)
                Case "B"
                    Gx = Gx - (Lat * 2.5)
                Case "C"
                    Gx = Gx - (Lat * 1.5)
                Case "D"
                    Gx = Gx - (Lat * 0.5)
            End Select


            ' Example: "4000D7459A" gives Y = 40 + 0.5 cell and X = -(74 + 59/60) - 3.5 cells =
            ' -74.9979167. That is the center of the cell GridFormat named, so the round trip
            ' returns the same number.
            Return Get_Grid(New MapPoint(Gx, Ny, ""))

        End Function

#End Region

#Region "   Get_Grids"


        Function Get_Grids(ByVal Point As MapPoint, Optional ByVal Distance As Double = 0.0) As MapPoly
            Get_Grids = Get_Grid_Polygon(Get_Grid(Point))
        End Function

        Function Get_Grids(ByVal Points As MapPoints, Optional ByVal Distance As Double = 0.0) As MapPoly()
            Dim pt As MapPoint
            Dim Grids As MapPoly()
            Dim tmpgrid As MapPoly
            For Each pt In Points.Points
                tmpgrid = Get_Grid_Polygon(Get_Grid(pt))
                ' Each point adds one polygon, so points in the same cell give duplicates. Empty
                ' Points returns Nothing.
                If Grids Is Nothing Then
                    ReDim Grids(0)
                Else
                    ReDim Preserve Grids(UBound(Grids) + 1)
                End If
                Grids(UBound(Grids)) = tmpgrid
            Next
            Return Grids
        End Function

        Function Get_Grids(ByVal Line As MapLineSegment, Optional ByVal Distance As Double = 0.0) As MapPoly()
            Get_Grids = _Get_Grids(Line, Distance)
        End Function

        Function Get_Grids(ByVal Line As MapLine, Optional ByVal Distance As Double = 0.0) As MapPoly()
            Get_Grids = _Get_Grids(Line, Distance)
        End Function

        Function Get_Grids(ByVal Polygon As MapPoly, Optional ByVal Distance As Double = 0.0) As MapPoly()
            Get_Grids = _Get_Grids(Polygon, Distance)
        End Function

        Private Function _Get_Grids(ByVal obj As Object, Optional ByVal distance As Double = 0.0) As MapPoly()
            '-- Make a box around this object, then fill
            '   in the returning mapsheet names with all the maps bounded by the
            '   box - make sure to add the ones that have the object in it.
            Dim left As Double = 0
            Dim right As Double = 0
            Dim bottom As Double = 0
            Dim top As Double = 0

            Dim baseMap As Integer = 0
            Dim mapi As Integer = 0
            Dim yr As Integer
            Dim xr As Integer
            Dim ny As Integer = 0
            Dim nx As Integer = 0
            Dim ext As MapRect
            Dim CurMap As MapPoly
            Dim Maps As MapPoly()

            ext = obj.Extent
            left = ext.Left
            right = ext.Right
            bottom = ext.Bottom
            top = ext.Top
            ' The box is widened by the distance, so that the cells farther out than one ring are
            ' tested too.
            If distance > 0 Then
                ext = New MapPoint(left, bottom).Buffer(distance).Extent : left = ext.Left : bottom = ext.Bottom
                ext = New MapPoint(right, top).Buffer(distance).Extent : right = ext.Right : top = ext.Top
            End If

            ' ny is the number of rows between bottom and top and nx the number of columns between
            ' left and right. Both are read as differences of grid numbers taken in the same
            ' column or row.
            ny = (Get_Grid(left, top) - Get_Grid(left, bottom)) / 86400
            nx = Get_Grid(right, bottom) - Get_Grid(left, bottom)
            baseMap = Get_Grid(left, bottom)

            ' Loops start one cell before and end one cell after the extent, so the neighbouring
            ' ring is tested too.
            For yr = -1 To ny + 1
                For xr = -1 To nx + 1
                    mapi = baseMap + (yr * 86400) + xr
                    CurMap = Get_Grid_Polygon(mapi)
                    ' obj is late bound: it must expose Extent, and Intersects and
                    ' DistanceToInMiles must accept it. A cell that touches the object is kept
                    ' without the distance test.
                    If CurMap.Intersects(obj) Then
                        If Maps Is Nothing Then
                            ReDim Maps(0)
                        Else
                            ReDim Preserve Maps(UBound(Maps) + 1)
                        End If
                        Maps(UBound(Maps)) = CurMap
                    Else
                        If distance > 0 Then
                            If CurMap.DistanceToInMiles(obj) <= distance Then
                                If Maps Is Nothing Then
                                    ReDim Maps(0)
                                Else
                                    ReDim Preserve Maps(UBound(Maps) + 1)
                                End If
                                Maps(UBound(Maps)) = CurMap
                            End If
                        End If
                    End If
                Next
            Next
            ' Nothing is returned when no cell qualifies, not an empty array.
            Return Maps
        End Function

#End Region

#Region "   Get_Gridlets"

        Function Get_Gridlets(ByVal Point As MapPoint, ByVal Gridlets As Integer, Optional ByVal Distance As Double = 0.0) As MapPoly
            Get_Gridlets = Get_Gridlet_Polygon(Get_Grid(Point), Get_Gridlet(Point, Gridlets), Gridlets)
        End Function

        Function Get_Gridlets(ByVal Points As MapPoints, ByVal Gridlets As Integer, Optional ByVal Distance As Double = 0.0) As MapPoly()
            Dim pt As MapPoint
            Dim gridl As MapPoly()
            Dim tmpgrid As MapPoly
            For Each pt In Points.Points
                tmpgrid = Get_Gridlet_Polygon(Get_Grid(pt), Get_Gridlet(pt, Gridlets), Gridlets)
                If gridl Is Nothing Then
                    ReDim gridl(0)
                Else
                    ReDim Preserve gridl(UBound(gridl) + 1)
                End If
                gridl(UBound(gridl)) = tmpgrid
            Next
            Return gridl
        End Function

        Function Get_Gridlets(ByVal Line As MapLineSegment, ByVal Gridlets As Integer, Optional ByVal Distance As Double = 0.0) As MapPoly()
            Get_Gridlets = _Get_Gridlets(Line, Gridlets, Distance)
        End Function

        Function Get_Gridlets(ByVal Line As MapLine, ByVal Gridlets As Integer, Optional ByVal Distance As Double = 0.0) As MapPoly()
            Get_Gridlets = _Get_Gridlets(Line, Gridlets, Distance)
        End Function

        Function Get_Gridlets(ByVal Polygon As MapPoly, ByVal Gridlets As Integer, Optional ByVal Distance As Double = 0.0) As MapPoly()
            Get_Gridlets = _Get_Gridlets(Polygon, Gridlets, Distance)
        End Function

#Region "   _Get_Gridlets"

        Private Function _Get_Gridlets(ByVal obj As Object, ByVal gridlets As Integer, Optional ByVal distance As Double = 0.0) As MapPoly()
            '-- Make a box around this object, then fill
            '   in the returning gridlets with all the gridlets bounded by the
            '   box - make sure to add the ones that have the object in it.
            Dim left As Double = 0
            Dim right As Double = 0
            Dim bottom As Double = 0
            Dim top As Double = 0

            Dim ny As Integer = 0
            Dim nx As Integer = 0
            Dim ext As MapRect
            Dim mapi As Object
            Dim baseMap As Object
            Dim yr As Integer
            Dim xr As Integer
            Dim gi As Integer
            Dim gi2 As Integer
            Dim CurMap As MapPoly
            Dim CurGridlet As MapPoly
            Dim Found As MapPoly()

            ext = obj.Extent
            left = ext.Left
            right = ext.Right
            bottom = ext.Bottom
            top = ext.Top
            If distance > 0 Then
                ext = New MapPoint(left, bottom).Buffer(distance).Extent : left = ext.Left : bottom = ext.Bottom
                ext = New MapPoint(right, top).Buffer(distance).Extent : right = ext.Right : top = ext.Top
            End If

            ny = (Get_Grid(left, top) - Get_Grid(left, bottom)) / 86400
            nx = Get_Grid(right, bottom) - Get_Grid(left, bottom)
            baseMap = Get_Grid(left, bottom)

            For yr = -1 To ny + 1
                For xr = -1 To nx + 1
                    mapi = baseMap + (yr * 86400) + xr
                    CurMap = Get_Grid_Polygon(mapi)
                    ' Gridlet number (gi * 10) + gi2 is row-major with row gi counted from the
                    ' top, the same encoding Get_Gridlet uses. Every sheet in the widened box is
                    ' split into Gridlets * Gridlets cells, and each one is tested.
                    For gi = 0 To (gridlets) - 1
                        For gi2 = 0 To (gridlets) - 1
                            CurGridlet = Get_Gridlet_Polygon(mapi, (gi * 10) + gi2, gridlets)
                            If CurGridlet.Intersects(obj) Then
                                If Found Is Nothing Then
                                    ReDim Found(0)
                                Else
                                    ReDim Preserve Found(UBound(Found) + 1)
                                End If
                                Found(UBound(Found)) = CurGridlet
                            Else
                                If distance > 0 Then
                                    If CurGridlet.DistanceToInMiles(obj) <= distance Then
                                        If Found Is Nothing Then
                                            ReDim Found(0)
                                        Else
                                            ReDim Preserve Found(UBound(Found) + 1)
                                        End If
                                        Found(UBound(Found)) = CurGridlet
                                    End If
                                End If
                            End If
                        Next
                    Next
                Next
            Next
            Return Found
        End Function

#End Region

#End Region

#End Region

    End Class

#End Region

#Region "Class mapvector"

    ''' <summary>
    ''' A plain 3D vector. The lat/lon constructor puts the north pole on +y, longitude 0 on +x and
    ''' longitude 90 on +z.
    ''' </summary>
    Friend Class mapvector

#Region " private data members "

        Private x As Double '-- x coordinate value
        Private y As Double '-- y coordinate value
        Private z As Double '-- z coordinate value

#End Region

#Region " constructors "

        ''' <summary>
        ''' CDbl accepts anything convertible to Double; any other value throws
        ''' InvalidCastException.
        ''' </summary>
        Public Sub New(ByVal xcoord As Object, ByVal ycoord As Object, ByVal zcoord As Object)
            '-- initialize the vector with the x, y, and z coordinates 
            Me.x = CDbl(xcoord)
            Me.y = CDbl(ycoord)
            Me.z = CDbl(zcoord)
        End Sub

        Public Sub New(ByVal lat As Double, ByVal lon As Double)
            '-- create an xyz vector on the unit sphere given spherical coordinates

            x = Math.Cos(lat * (Math.PI) / 180) * Math.Cos(lon * (Math.PI) / 180)
            y = Math.Sin(lat * (Math.PI) / 180)
            z = Math.Cos(lat * (Math.PI) / 180) * Math.Sin(lon * (Math.PI) / 180)


        End Sub

        Public Sub New(ByVal p As MapPoint)
            '-- make a mapvector out of a MapPoint (treat Y as latitude and X as longitude)
            '-- the MapPoint must have its coord sys set to latlon!

            Me.New(p.Y, p.X)

        End Sub

#End Region

#Region " public property coordx "

        Public Property coordx() As Double
            Get
                Return x
            End Get
            Set(ByVal Value As Double)
                x = Value
            End Set
        End Property

#End Region

#Region " public property coordy "

        Public Property coordy() As Double
            Get
                Return y
            End Get
            Set(ByVal Value As Double)
                y = Value
            End Set
        End Property

#End Region

#Region " public property coordz "

        Public Property coordz() As Double
            Get
                Return z
            End Get
            Set(ByVal Value As Double)
                z = Value
            End Set
        End Property

#End Region

#Region " public function add "

        Public Overloads Function add(ByVal v2 As mapvector) As mapvector
            '-- add one vector to *this   
            '-- returns a new mapvector representing the result

            Return add(Me, v2)

        End Function

#End Region

#Region " public overloaded function add "

        Public Overloads Function add(ByVal v1 As mapvector, ByVal v2 As mapvector) As mapvector
            '-- add v1 to v2
            '-- returns a new mapvector representing the result

            add = New mapvector(v1.x + v2.x, v1.y + v2.y, v1.z + v2.z)

        End Function

#End Region

#Region " public function diff "

        Public Overloads Function diff(ByVal v2 As mapvector) As mapvector
            '-- subtract a vector from *this
            '-- v2 is subtracted from Me
            '-- returns a new mapvector representing the result

            Return diff(Me, v2)

        End Function

#End Region

#Region " public overloaded function diff "

        Public Overloads Function diff(ByVal v1 As mapvector, ByVal v2 As mapvector) As mapvector
            '-- subtract one vector from another
            '-- v2 is subtracted from v1
            '-- returns a new mapvector representing the result

            Return New mapvector(v1.x - v2.x, v1.y - v2.y, v1.z - v2.z)

        End Function

#End Region

#Region " public function dot "

        Public Overloads Function dot(ByVal v2 As mapvector) As Double
            '-- compute the dot product of *this with another vector.
            '-- returns a double which represents the result

            Return dot(Me, v2)

        End Function

#End Region

#Region " public overloaded function dot "

        Public Overloads Function dot(ByVal v1 As mapvector, ByVal v2 As mapvector) As Double
            '-- compute the dot product of one vector with another
            '-- returns a double which represents the result

            Return (v1.x * v2.x) + (v1.y * v2.y) + (v1.z * v2.z)

        End Function

#End Region

#Region " public function magnitude "

        Public Overloads Function magnitude(ByVal v As mapvector) As Double
            '-- calculate the magnitude of the given vector
            '-- returns a double which represents the result

            Return Math.Sqrt(v.dot(v))

        End Function

        Public Overloads Function magnitude() As Double
            '-- calculate the magnitude of the given vector
            '-- returns a double which represents the result
            Return magnitude(Me)
        End Function

#End Region

#Region " public function scale "

        Public Overloads Function scale(ByVal a As Double) As mapvector
            '-- scale a mapvector by some factor

            Return scale(Me, a)

        End Function

#End Region

#Region " public overloaded function scale "

        Public Overloads Function scale(ByVal v As mapvector, ByVal a As Double) As mapvector
            '-- scale a mapvector by some factor

            Return New mapvector(v.x * a, v.y * a, v.z * a)

        End Function

#End Region

#Region " public function unit "

        Public Overloads Function unit(ByVal v As mapvector) As mapvector
            '-- scale a mapvector to unit length
            Dim l As Double

            l = v.magnitude

            ' A zero-length vector divides by zero and yields NaN components rather than an
            ' exception.
            Return New mapvector(v.x / l, v.y / l, v.z / l)

        End Function

        Public Overloads Function unit() As mapvector
            '-- scale a mapvector to unit length
            Return unit(Me)
        End Function

#End Region

#Region " public function spherical "

        Public Overloads Function spherical(ByVal v As mapvector) As MapPoint
            '-- given a mapvector, convert it to spherical coordinates
            '-- returns an instance of MapPoint, with coordinate system set 
            '   to latlon, where Y = latitude, X = longitude

            Dim u As mapvector

            u = v.unit

            ' Atan2 gives longitude in -180..180 and Asin gives latitude in -90..90. The vector is
            ' normalised first because Asin needs y within -1..1.
            Return New MapPoint(Math.Atan2(u.z, u.x) * 180 / Math.PI, _
                                 Math.Asin(u.y) * 180 / Math.PI, "")

        End Function

        Public Overloads Function spherical() As MapPoint
            '-- convert *this to spherical coordinates
            '-- returns an instance of MapPoint, with coordinate system set 
            '   to latlon, where Y = latitude, X = longitude

            Return spherical(Me)

        End Function

#End Region

#Region " public function readlat "

        Public Function readlat() As Double
            '-- convert a mapvector to spherical coordinates, extract
            '   and return the latitude

            Dim u As mapvector

            u = unit()

            Return Math.Asin(u.y) * 180 / Math.PI

        End Function

#End Region

#Region " public function readlon "

        Public Function readlon() As Double
            '-- convert a mapvector to spherical coordinates, extract
            '   and return the longitude

            Dim u As mapvector

            u = unit()

            Return Math.Atan2(u.z, u.x) * 180 / Math.PI

        End Function

#End Region

#Region " public function cross "

        Public Overloads Function cross(ByVal v1 As mapvector, ByVal v2 As mapvector) As mapvector
            '-- compute the cross product of two vectors
            '-- returns a new mapvector representing the result

            Return New mapvector(v1.y * v2.z - v2.y * v1.z, _
                                    -(v1.x * v2.z - v2.x * v1.z), _
                                    v1.x * v2.y - v2.x * v1.y)

        End Function

#End Region

#Region " public overloaded function cross "

        Public Overloads Function cross(ByVal v1 As mapvector) As Object
            '-- compute the cross product of *this with another vector.
            '-- returns a new mapvector representing the result

            Return cross(Me, v1)

        End Function

#End Region

    End Class

#End Region
#Region "Class Helper classes"

    Public Class RadialCompare
        Implements IComparer

        Public p0 As MapPoint

        Public Sub New(ByVal p As MapPoint)
            '-- make a radial compare class
            p0 = p
        End Sub

#Region " public function IsLeft "


        Public Shared Function IsLeft(ByVal lp1 As MapPoint, ByVal lp2 As MapPoint, ByVal p As MapPoint) As Double
            ' This is twice the signed area of triangle lp1, lp2, p. It is positive when p is left
            ' of the directed line lp1 to lp2 (Y up), negative on the right and zero on the line.
            ' Example: lp1 (0,0), lp2 (1,0), p (0,1) gives 1.
            Return ((lp2.X - lp1.X) * (p.Y - lp1.Y) - (p.X - lp1.X) * (lp2.Y - lp1.Y))
        End Function

        '-- return positive if p2 is left of p1, negative if p2 is right of p1, and zero if p2 is on the p1-p0 segment
#End Region

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim d As Double
            Dim p1 As MapPoint
            Dim p2 As MapPoint

            ' The arguments are swapped, so x sorts after y when x is left of the ray from p0
            ' through y, and ascending order runs counterclockwise around p0. The ordering is
            ' consistent only when all points lie within one half-plane around p0. Points on a
            ' common ray compare equal.
            p1 = y
            p2 = x
            d = IsLeft(p0, p1, p2)

            If d < 0 Then Return -1
            If d > 0 Then Return 1

            Return 0

        End Function


    End Class

#End Region
#Region "Class Transforms"

    Public Class Transforms

#Region "Public Sub New Identity Matrix"

        ''' <summary>
        ''' Points are row vectors [x y 1] multiplied on the left, so translation lives in row 2.
        ''' </summary>
        Public Matrix(2, 2) As Double

        Public Sub New()
            '-- create an identity matrix

            For i = 0 To 2
                For j = 0 To 2
                    Matrix(i, j) = IIf(i = j, 1, 0)
                Next
            Next

        End Sub
#End Region

#Region "Public Sub New copy constructor"

        Public Sub New(ByVal T As Transforms)
            '-- copy constructor

            For i = 0 To 2
                For j = 0 To 2
                    Matrix(i, j) = T.Matrix(i, j)
                Next
            Next

        End Sub
#End Region

#Region "Public Function Identity"

        Shared Function Identity() As Transforms
            '-- return a transformation matrix with an identity 
            '-- returns a Transforms object that represents the result
            Return New Transforms
        End Function
#End Region

#Region "Public Function Compose"

        Function Compose(ByVal T As Transforms) As Transforms
            '-- compose the given transformation with this one
            '-- that is, this transform followed by the one passed in
            '-- returns a Transforms object that represents the result

            Dim T2 As New Transforms

            For i = 0 To 2
                For j = 0 To 2
                    T2.Matrix(i, j) = 0

                    For k = 0 To 2
                        ' The result is Me times T. With row vectors, a point goes through Me
                        ' first and T second.
                        T2.Matrix(i, j) = T2.Matrix(i, j) + Matrix(i, k) * T.Matrix(k, j)
                    Next
                Next
            Next

            Return T2

        End Function
#End Region

#Region "Public Function Rotate"

        Function Rotate(ByVal Theta As Double) As Transforms
            '-- return the transform for rotation by given angle about the 
            '-- origin after this transform is applied,

            Dim R As New Transforms
            Dim Cos As Double
            Dim Sin As Double

            Cos = Math.Cos(Theta)
            Sin = Math.Sin(Theta)

            ' With row vectors this turns points counterclockwise (Y up) by Theta, given in
            ' radians. Example: Theta = pi/2 maps (1,0) to (0,1).
            R.Matrix(0, 0) = Cos
            R.Matrix(0, 1) = Sin
            R.Matrix(0, 2) = 0

            R.Matrix(1, 0) = -Sin
            R.Matrix(1, 1) = Cos
            R.Matrix(1, 2) = 0

            R.Matrix(2, 0) = 0
            R.Matrix(2, 1) = 0
            R.Matrix(2, 2) = 1

            Return Compose(R)

        End Function

        Function Rotate(ByVal Theta As Double, ByVal P As MapPoint) As Transforms
            '-- return the transform for rotation by given angle about a given 
            '-- point after this transform is applied.

            Return Translate(-P.X, -P.Y).Rotate(Theta).Translate(P.X, P.Y)

        End Function
#End Region

#Region "Public Function Translate"

        Function Translate(ByVal Dx As Double, ByVal Dy As Double) As Transforms
            '-- return the transform for translation by given amounts in 
            '-- this coordinate system, Dx is the amount to translate in the X direction
            '-- Dy is the amount to translate in the Y direction.

            Dim Tr As Transforms

            Tr = New Transforms()

            Tr.Matrix(2, 0) = Dx
            Tr.Matrix(2, 1) = Dy

            Return Compose(Tr)

        End Function
#End Region

#Region "Public Function Scale"

        Function Scale(ByVal S As Double) As Transforms
            '-- return the transform for scaling in this coordinate system
            '-- the amount specified about the origin

            Dim Sc As Transforms

            Sc = New Transforms()

            Sc.Matrix(0, 0) = S
            Sc.Matrix(1, 1) = S

            Return Compose(Sc)

        End Function

        Function Scale(ByVal S As Double, ByVal P As MapPoint) As Transforms
            '-- return the transform for scaling the given amount about a 
            '-- given point after this transformation is applied

            Return Translate(-P.X, -P.Y).Scale(S).Translate(P.X, P.Y)

        End Function
#End Region

#Region "Public Function Skew"

        Function Skew(ByVal Sx As Double, ByVal Sy As Double) As Transforms
            '-- return the transform for scaling in this coordinate system
            '-- by the scale factors specified about the origin.

            Dim Sk As Transforms

            Sk = New Transforms()

            ' Scales X by Sx and Y by Sy independently; off-diagonal terms stay 0.
            Sk.Matrix(0, 0) = Sx
            Sk.Matrix(1, 1) = Sy

            Return Compose(Sk)

        End Function

        Function Skew(ByVal Sx As Double, ByVal Sy As Double, ByVal P As MapPoint) As Transforms
            '-- return the transform for scaling by the given amount about a
            '-- given point after this transformation is applied

            Return Translate(-P.X, -P.Y).Skew(Sx, Sy).Translate(P.X, P.Y)

        End Function

#End Region

    End Class
#End Region
#Region "Class Binary Reader Extended"

    Public Class BinaryReaderExtended
        Inherits System.IO.BinaryReader
#Region "Public Sub New BinaryReaderExtended"
        Public Sub New(ByVal input As System.IO.Stream)
            MyBase.New(input)
        End Sub
        Public Sub New(ByVal input As System.IO.Stream, ByVal encoding As System.Text.Encoding)
            MyBase.New(input, encoding)
        End Sub
        ''' <summary>
        ''' Reverses the first len bytes in place; B must hold at least len bytes.
        ''' </summary>
        Private Sub SwapBytes(ByRef B() As Byte, ByVal len As Integer)
            Dim I As Integer
            Dim bTemp As Byte
            For I = 0 To len \ 2 - 1
                bTemp = B(I)
                B(I) = B(len - 1 - I)
                B(len - 1 - I) = bTemp
            Next
        End Sub
        Private Sub SwapBytes(ByRef B() As Byte, ByVal at As Integer, ByVal len As Integer)
            Dim I As Integer
            Dim bTemp As Byte
            For I = 0 To len \ 2 - 1
                bTemp = B(at + I)
                B(at + I) = B(at + len - 1 - I)
                B(at + len - 1 - I) = bTemp
            Next
        End Sub
#End Region
#Region "Public Function ReadDoubleBE"
        Public Function ReadDoubleBE() As Double
            Dim B(8) As Byte
            ' Near end of stream ReadBytes returns fewer bytes, and the swap then throws
            ' IndexOutOfRangeException. BitConverter uses machine byte order, so reversing
            ' big-endian file bytes gives the right value only on little-endian hosts.
            B = ReadBytes(8)
            SwapBytes(B, 8)
            ReadDoubleBE = BitConverter.ToDouble(B, 0)
        End Function
#End Region
#Region "Public Function ReadInt32BE"
        Public Function ReadInt32BE() As Integer
            Dim B(4) As Byte
            B = ReadBytes(4)
            SwapBytes(B, 4)
            ReadInt32BE = BitConverter.ToInt32(B, 0)
        End Function
        Public Function ReadInt32BEs(ByVal n As Integer) As Integer()
            Dim B(n * 4) As Byte
            Dim I As Integer
            Dim ix(n - 1) As Integer
            B = ReadBytes(n * 4)
            For I = 0 To n - 1
                ' Each 4-byte group is reversed in place at offset I * 4 before it is converted.
                SwapBytes(B, I * 4, 4)
                ix(I) = BitConverter.ToInt32(B, I * 4)
            Next
            Return ix
        End Function
#End Region
    End Class
#End Region
#Region "Binary Writer Extended"

    Public Class BinarywriterExtended
        Inherits System.IO.BinaryWriter
#Region "   public BinaryWriterExtended"
        Public Sub New(ByVal input As System.IO.Stream)
            MyBase.New(input)
        End Sub
        Public Sub New(ByVal input As System.IO.Stream, ByVal encoding As System.Text.Encoding)
            MyBase.New(input, encoding)
        End Sub
#End Region
#Region " private sub SwapBytes"
        Private Sub SwapBytes(ByRef B() As Byte, ByVal len As Integer)
            ' Reverses a vector of bytes, in place
            Dim I As Integer
            Dim bTemp As Byte
            For I = 0 To len \ 2 - 1
                bTemp = B(I)
                B(I) = B(len - 1 - I)
                B(len - 1 - I) = bTemp
            Next
        End Sub
#End Region
#Region " public sub writedoublebe"
        Public Sub WriteDoubleBE(ByVal d As Double)
            Dim B(8) As Byte
            ' GetBytes gives machine order. Reversing makes the bytes big-endian on little-endian
            ' hosts, matching ReadDoubleBE.
            B = BitConverter.GetBytes(d)
            SwapBytes(B, 8)
            Write(B, 0, 8)
        End Sub
#End Region
#Region " public sub writeintbe"
        Public Sub WriteInt32BE(ByVal i As Integer)
            Dim B(4) As Byte
            B = BitConverter.GetBytes(i)
            SwapBytes(B, 4)
            Write(B, 0, 4)
        End Sub
#End Region
    End Class
#End Region
End Namespace
#End Region
