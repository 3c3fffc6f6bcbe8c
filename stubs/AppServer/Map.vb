' Part of the application server stand-in: the map commands. QMBulk answers real queries over the
' layer tables of seed.sql (map_<layer>: the layer's attributes and its geometry in "shape",
' "x,y,x,y[:x,y,...]"). QMcmd;zoom draws no map, which is a renderer's work: it makes a plain
' image of the asked size and answers the bounds that the asked centre, altitude and size give.
Imports System.Drawing
Imports System.Globalization

Public Class Map
    Private m_Run As Func(Of String, String(), DataTable)
    Private m_Images As New Dictionary(Of String, Byte())

    ' Metres of the view's height (the altitude the client asks for) for each degree of latitude.
    Private Const MetresPerDegree As Double = 111320

    ' run: the server's query with its parameters @p0, @p1...
    Public Sub New(ByVal run As Func(Of String, String(), DataTable))
        m_Run = run
    End Sub

    ' The images that zoom answered, by the path it named.
    Public Function Image(ByVal urlPath As String) As Byte()
        Dim bytes As Byte() = Nothing
        m_Images.TryGetValue(urlPath, bytes)
        Return bytes
    End Function

    ' verb;state;county;layer;fields;... (see each verb below); the flag after the filter, True or
    ' -1, puts the record's id in front of its attributes. The pattern verbs add a second flag,
    ' which gives each record once (a street's name once for its several segments).
    Public Function Bulk(ByVal argument As String) As String
        Dim a() As String = argument.Split(";"c)
        Dim verb As String = a(0).ToLower()
        Dim table As String = "map_" & a(3).ToLower()
        If Not Regex.IsMatch(table, "^\w+$") OrElse m_Run("SELECT name FROM sqlite_master WHERE type = 'table' AND name = @p0", New String() {table}).Rows.Count = 0 Then
            Return "ERR - Layer not found: " & a(3)
        End If
        Dim fields As New List(Of String)(a(4).Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries))
        Dim condition As String = a(5)
        Dim pattern As String = Nothing
        Dim box() As Double = Nothing
        Dim idFlag As String = a(a.Length - 1), distinct As Boolean = False
        Select Case verb
            Case "getshapes", "getattribs"                  ' filter;top;bottom;left;right;flag
                box = Bounds(New Double() {Number(a(8)), Number(a(6)), Number(a(9)), Number(a(7))})
            Case "intersectshapes"                          ' filter;polygon;0;flag
                box = Bounds(a(6).Split(","c, ":"c).Select(Function(v) Number(v)).ToArray())
            Case "instrshapes", "instrattribs"              ' attribute;pattern with *;flag;once flag
                condition = a(5) & " LIKE @p0"
                pattern = a(6).Replace("*", "%")
                idFlag = a(7)
                distinct = (a(8) = "True" OrElse a(8) = "-1")
        End Select
        For Each name As String In fields.Concat(New String() {If(pattern Is Nothing, "id", a(5))})
            If Not Regex.IsMatch(name, "^\w+$") Then Return "ERR - Invalid field: " & name
        Next
        Dim withId As Boolean = (idFlag = "True" OrElse idFlag = "-1")

        Dim parts As Match = Regex.Match(condition, "^(.*?)(\s+order\s+by\s+.*)?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim sql As String = String.Format("SELECT id, shape{0} FROM {1}{2}{3}",
            String.Concat(fields.Select(Function(f) ", " & f).ToArray()), table,
            If(parts.Groups(1).Value.Trim().Length > 0, " WHERE " & parts.Groups(1).Value, ""), parts.Groups(2).Value)
        Dim records As New List(Of String)
        For Each row As DataRow In m_Run(sql, If(pattern Is Nothing, New String() {}, New String() {pattern})).Rows
            If box IsNot Nothing AndAlso Not Overlap(box, Bounds(CStr(row("shape")).Split(","c, ":"c).Select(Function(v) Number(v)).ToArray())) Then Continue For
            Dim label As New List(Of String)
            If withId Then label.Add(CStr(row("id")))
            For Each f As String In fields
                label.Add(Convert.ToString(row(f), CultureInfo.InvariantCulture))
            Next
            Dim record As String = String.Join(":", label.ToArray()) & If(verb.EndsWith("attribs"), "", "," & CStr(row("shape")))
            If Not (distinct AndAlso records.Contains(record)) Then records.Add(record)
        Next
        Return "OK;" & String.Join(";", records.ToArray())
    End Function

    ' zoom;width;height;state;county;lat;lon;altitude[;mrsid]; altitude -1 is the whole county.
    Public Function Zoom(ByVal argument As String) As String
        Dim a() As String = argument.Split(";"c)
        Dim width As Integer = Integer.Parse(a(1)), height As Integer = Integer.Parse(a(2))
        Dim lat As Double = Number(a(5)), lon As Double = Number(a(6)), altitude As Double = Number(a(7))
        If altitude = -1 Then
            Dim county As DataTable = m_Run("SELECT top, bottom, left, right FROM map_counties WHERE state = @p0 AND county = @p1", New String() {a(3), a(4)})
            If county.Rows.Count = 0 Then Return "ERR - County not found: " & a(4)
            With county.Rows(0)
                lat = (CDbl(.Item("top")) + CDbl(.Item("bottom"))) / 2
                lon = (CDbl(.Item("left")) + CDbl(.Item("right"))) / 2
                altitude = Math.Max(CDbl(.Item("top")) - CDbl(.Item("bottom")), (CDbl(.Item("right")) - CDbl(.Item("left"))) * height / width) * MetresPerDegree
            End With
        End If
        Dim latSpan As Double = altitude / MetresPerDegree
        Dim lonSpan As Double = latSpan * width / height

        Dim output As New MemoryStream()
        Using plain As New Bitmap(width, height), g As Graphics = Graphics.FromImage(plain)
            g.Clear(Color.FromArgb(238, 234, 222))
            plain.Save(output, Imaging.ImageFormat.Png)
        End Using
        Dim urlPath As String = String.Format("/maps/map{0}_wd{1}_ht{2}.png", m_Images.Count + 1, width, height)
        m_Images(urlPath) = output.ToArray()
        Return String.Format(CultureInfo.InvariantCulture, "OK;{0};{1},{2},{3},{4}", urlPath,
                             lat + latSpan / 2, lat - latSpan / 2, lon - lonSpan / 2, lon + lonSpan / 2)
    End Function

    ' The box around x,y pairs: left, bottom, right, top.
    Private Shared Function Bounds(ByVal xy() As Double) As Double()
        Dim xs = Enumerable.Range(0, xy.Length \ 2).Select(Function(i) xy(2 * i)).ToArray()
        Dim ys = Enumerable.Range(0, xy.Length \ 2).Select(Function(i) xy(2 * i + 1)).ToArray()
        Return New Double() {xs.Min(), ys.Min(), xs.Max(), ys.Max()}
    End Function

    Private Shared Function Overlap(ByVal a() As Double, ByVal b() As Double) As Boolean
        Return a(0) <= b(2) AndAlso b(0) <= a(2) AndAlso a(1) <= b(3) AndAlso b(1) <= a(3)
    End Function

    Private Shared Function Number(ByVal text As String) As Double
        Return Double.Parse(text, CultureInfo.CurrentCulture)
    End Function

End Class
