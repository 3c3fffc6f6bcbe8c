''' <summary>
''' Parses text lines of per-county ortho adjustments into entries indexed by FIPS and by lowercase
''' county name, then looks an entry up by either key. Each entry holds a rotation angle, two zoom
''' factors and two offsets. GetOrthoAdjustment finds nothing until SetData has run. Until then, and
''' for any unknown key, it returns the default entry, which has no rotation, unit zoom and zero
''' offsets.
''' </summary>
Public Class COrthoAdjustmentEntry
    Public m_szFIPS As String = String.Empty
    Public m_szCounty As String = String.Empty
    Public m_nAngle As Single = 0       'in degrees
    Public m_nXZoom As Single = 1     'additional zoom in N-S axis; 1.001 zooms one meter in 1000 meters
    Public m_nYZoom As Single = 1     'additional zoom in E-W axis; 1.001 zooms one meter in 1000 meters
    Public m_nXOffset As Single = 0.0       'offset in SPCS feet; SPCS coordinates increase NORTH, INCREASE EAST
    Public m_nYOffset As Single = 0.0       'offset in SPCS feet; SPCS coordinates increase NORTH, INCREASE EAST

    Public Sub New()
        m_szFIPS = ""
        m_szCounty = ""
        m_nAngle = 0
        m_nXZoom = 1
        m_nYZoom = 1
        m_nXOffset = 0
        m_nYOffset = 0
    End Sub

    Public Sub New(ByVal szFIPS As String, ByVal szCounty As String, ByVal nAngle As Single, ByVal nXZoom As Single, ByVal nYZoom As Single, ByVal nXOffset As Single, ByVal nYOffset As Single)
        m_szFIPS = szFIPS
        ' The name is lowercased, so a county lookup matches only lowercase keys.
        m_szCounty = szCounty.ToLower
        m_nAngle = nAngle
        m_nXZoom = nXZoom
        m_nYZoom = nYZoom
        m_nXOffset = nXOffset
        m_nYOffset = nYOffset
    End Sub

    Public ReadOnly Property FIPS() As String
        Get
            Return m_szFIPS
        End Get
    End Property

    Public ReadOnly Property County() As String
        Get
            Return m_szCounty
        End Get
    End Property

End Class

Public Class COrthoAdjustments
    Public m_DefaultAdjustment As New COrthoAdjustmentEntry
    Public m_ENTRIES_byFIPS As New Hashtable
    Public m_ENTRIES_byCounty As New Hashtable

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A data line holds six comma-separated fields. The first gives five FIPS characters, one
    ''' skipped character and then the county name; the rest are the angle, X zoom, Y zoom, X offset
    ''' and Y offset. Blank lines, lines starting with an apostrophe and lines with any other field
    ''' count are skipped.
    ''' </summary>
    Public Sub SetData(ByVal szData As String)
        Dim SR As New System.IO.StringReader(szData)
        Dim szLine As String = SR.ReadLine

        Do Until szLine Is Nothing
            If szLine.Length > 0 Then
                If szLine.StartsWith("'") = False Then
                    Dim Parts() As String = szLine.Trim.Split(",".ToCharArray)
                    If Parts.Length = 6 Then
                        ' For example, "12345 polk,1.5,1,1,0,0" gives FIPS "12345", county "polk"
                        ' and an angle of 1.5. A first field shorter than six characters, or any
                        ' field that is not a number, throws.
                        Dim OA As New COrthoAdjustmentEntry(Parts(0).Substring(0, 5), Parts(0).Substring(6), Single.Parse(Parts(1)), Single.Parse(Parts(2)), Single.Parse(Parts(3)), Single.Parse(Parts(4)), Single.Parse(Parts(5)))
                        ' Hashtable.Add throws on a duplicate key. That stops parsing, and the
                        ' entries already added are kept.
                        m_ENTRIES_byFIPS.Add(OA.FIPS, OA)
                        m_ENTRIES_byCounty.Add(OA.County, OA)
                    End If
                End If
            End If
            szLine = SR.ReadLine
        Loop

    End Sub

    ''' <summary>
    ''' FIPS keys are tried before county names. Both lookups are case-sensitive.
    ''' </summary>
    Public Function GetOrthoAdjustment(ByVal szFIPS_or_County As String) As COrthoAdjustmentEntry
        If m_ENTRIES_byFIPS.ContainsKey(szFIPS_or_County) Then
            Return m_ENTRIES_byFIPS(szFIPS_or_County)
        End If
        If m_ENTRIES_byCounty.ContainsKey(szFIPS_or_County) Then
            Return m_ENTRIES_byCounty(szFIPS_or_County)
        End If
        ' This one default instance is returned for every miss, so changing its fields changes
        ' every later fallback.
        Return m_DefaultAdjustment
    End Function

End Class
