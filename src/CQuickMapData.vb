Imports TicketSearch.PolyMap
''' <summary>
''' Holds the quick map's state. Every field is public, and nothing here checks the fields or links
''' them.
''' </summary>
Public Class CQuickMapData
    ''' <summary>
    ''' Both limits are one mile.
    ''' </summary>
    Public Const m_MaxPolygonSizeInMiles As Double = 1.0R
    Public Const m_MaxSegmentLengthInMiles As Double = 1.0R

    Public m_MapCoords As New TicketSearch.PolyMap.MapCoordinates

    ' State and county of the selection
    Public m_st As String
    ''' <summary>
    ''' m_st and m_co start as Nothing.
    ''' </summary>
    Public m_co As String

    ' Grid search grids
    Public m_Grids As Collection = New Collection
    Public m_GridsSelected As Collection = New Collection
    Public m_GridsSearched As Collection = New Collection

    ' The grid that was found by the location string
    Public m_GridFound As MapPoly = New MapPoly

    ' Place and highway search flash items
    Public m_PlacePt As MapPoint
    Public m_PlacePts As Collection = New Collection
    ''' <summary>
    ''' Each GraphicsPath holds GDI+ resources until it is disposed.
    ''' </summary>
    Public m_FlashLn As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath
    Public m_FlashPt As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath

    ' Street search streets
    Public m_StreetsList As Collection = New Collection

    ' Cross search streets
    Public m_Streets2List As Collection = New Collection
    Public m_AllOfStreet As Collection = New Collection
    Public m_AllOfCross As Collection = New Collection
    Public m_Intersection_Points As Collection = New Collection

    ' Items highlighted from just being moused over
    Public m_Highlighted As Collection = New Collection

    ' Used for printing location
    Public m_abbr As New Abbr  'holds locations

    ' Map draw
    Public m_PolygonDraw As Boolean     'If the work area is being polygon drawn
    Public m_PolyLineDraw As Boolean    'If the polygon selection is being made
    Public m_PolyDraw As Boolean        'If a polygon has been drawn with the mouse
    Public m_LineDraw As Boolean        'If a line is being drawn by the using lasso tool
    Public m_Drawing As Boolean         'The work area is being drawn
    ''' <summary>
    ''' Point is a structure, so m_DrawLast and m_ZoomStart hold copies and start at (0, 0).
    ''' </summary>
    Public m_DrawLast As Point          'The last position of the drawing
    ''' <summary>
    ''' Starts as Nothing. The Graphics is neither created nor disposed here.
    ''' </summary>
    Public m_pDraw As Graphics          'The graphics element drawing on

    ' Work Area Tool Group 
    ' used to determine if the area has been zoomed in
    Public m_Zooming As Boolean         'If the user is zooming into the map using the rectangle tool
    Public m_ZoomStart As Point         'The starting position of the zoom rectangle    
    ''' <summary>
    ''' Last in, first out: Pop returns the entry pushed most recently.
    ''' </summary>
    Public m_ZoomLast As Stack = New Stack

    ' Work Area
    Public m_WorkArea As Collection = New Collection            'The work area drawn by the user
    Public m_AreaSelected As Collection = New Collection        'The work area selected from the data view

    ' Remember the texture brush, so that the picture box and work area don't
    ' have to keep redrawing the brush on top of the texture
    Public m_staticTextureBrush As Brush

    ' Remember the last pen used to draw the last line.
    Public m_staticPenRubout As Pen

    ' Last Line to be drawn on the monitor
    Public m_LastLine As Stack = New Stack

    Public m_BullseyeDraw As Boolean                            'if the bullseye is drawing
    Public m_Bullseye As Collection = New Collection            'the bullseye information

    ' Near/Intersection Get
    Public m_NearGet As Boolean                                 'get the near point from the monitor
    Public m_InterGet As Boolean                                'get the intersection point from the monitor
    Public m_PlaceGet As Boolean                                'get the place point from the map

    Public m_GridsDisplayed As Boolean                          'flag if the selected items have been displayed or removed
    Public m_DistanceOn As Boolean

    Public m_Distances As Collection = New Collection           'holds distance markers
    Public m_DistanceDraw As MapLine = New MapLine              'Draw the distance on the monitor

    ''' <summary>
    ''' Starts as a new MapPoint rather than Nothing, unlike m_PlacePt.
    ''' </summary>
    Public m_JumpToLatLongPoint As MapPoint = New MapPoint
    Public m_JumpToLatLongPointOn As Boolean
    Public m_DrawLatLong As Boolean

    ' Area Tool Group, for making a selection of the nodes and work for that selection
    Public m_Blocks As Collection = New Collection

    '2005-02-07
    ' Parcel variables
    Public m_Parcels As ArrayList = New ArrayList
    Public m_ParcelsDisplayed As Boolean
    ''' <summary>
    ''' This Collection is indexed from 1, unlike the ArrayList m_Parcels, which is indexed from 0.
    ''' </summary>
    Public m_ParcelPts As Collection = New Collection
    Public m_ParcelHighlight As MapPoly = New MapPoly

    '2006-07-06
    ' RR Marker variables
    Public m_RRMarkers As ArrayList = New ArrayList
    Public m_RRMarkerPts As Collection = New Collection
    Public m_RRMarkerPt As MapPoint = New MapPoint

    ' Wireline Variables
    ' The image of the area selected
    Public m_OrthoImage As Image = Nothing
    Public m_OrthoCoords As MapCoordinates = New MapCoordinates
    ''' <summary>
    ''' Starts at 0. m_OrthoImage and m_OrthoStreets start as Nothing.
    ''' </summary>
    Public m_OrthoZoom As Integer
    Public m_OrthoStreets As Image = Nothing
    Public m_VginOrtho As Boolean = False

End Class
