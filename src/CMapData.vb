''' <summary>
''' Holds map state for one item: a grids collection, shape, coordinates, extent, altitude, mapping
''' method and highlights. Reset puts every field back to the constructor's starting values so the
''' instance can be reused.
''' </summary>
Public Class CMapData
    
    Public theGrids As Collection
    Public theShape As PolyMap.MapPoly
    Public theMapCoords As PolyMap.MapCoordinates
    Public theExtent As PolyMap.MapRect
    Public nAltitude As Integer
    Public szMappingMethod As String
    Public theHighlight As Collection

    Public Sub New()
        theGrids = Nothing
        theShape = Nothing
        theMapCoords = Nothing
        theExtent = Nothing
        ' Reset restores this same -1.
        nAltitude = -1
        szMappingMethod = ""
        theHighlight = New Collection
        theMapCoords = New PolyMap.MapCoordinates
    End Sub

    Public Sub Reset()
        ' theGrids starts as Nothing, so this test skips it until a collection has been assigned.
        ' The items are removed from index 1 until none remain, and then the reference is dropped.
        If (TypeOf (theGrids) Is Collection) = True Then
            Do Until theGrids.Count = 0
                theGrids.Remove((1))
            Loop
            theGrids = Nothing
        End If
        If theShape Is Nothing = False Then
            theShape = Nothing
        End If
        If theMapCoords Is Nothing = False Then
            theMapCoords = Nothing
        End If
        theMapCoords = New PolyMap.MapCoordinates
        If theExtent Is Nothing = False Then
            theExtent = Nothing
        End If
        nAltitude = -1
        szMappingMethod = ""
        theHighlight = New Collection
    End Sub

End Class
