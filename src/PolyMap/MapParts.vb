' Keeps an ordered list of MapPoints parts in an array that grows by one slot per Add, and Clear
' drops it back to Nothing. The copy constructor rebuilds every part under one shared name.
' ToLineSegments joins each part's segments in part order.
Namespace PolyMap
Public Class MapParts
    Public Name As String

    Public Part() As MapPoints
    '****************Adding and Removing****************************
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Each part is rebuilt through the MapPoints copy constructor, so every part gets a new Points
    ''' array and the name Named in place of its own; Pen and HatchBrush are not carried over.
    ''' </summary>
    Public Sub New(ByVal prts As MapParts, ByVal Named As String)
        ReDim Part(prts.Count - 1)
        For i As Integer = 0 To prts.Count - 1
            Part(i) = New MapPoints(prts.Part(i), Named)
        Next
        Name = Named
    End Sub
    Public Sub New(ByVal points As MapPoints, Optional ByVal Named As String = "")
        Me.Add(points)
        Me.Name = Named
    End Sub

    ''' <summary>
    ''' ReDim Preserve copies the whole array on each call, so adding n parts one at a time costs
    ''' O(n²) element copies.
    ''' </summary>
    Public Sub Add(ByVal points As MapPoints)
        If Part Is Nothing Then
            ReDim Part(0)
        Else
            ReDim Preserve Part(UBound(Part) + 1)
        End If
        Part(UBound(Part)) = points
        If points.Name IsNot Nothing Then Part(UBound(Part)).Name = points.Name
        If points.Pen IsNot Nothing Then Part(UBound(Part)).Pen = points.Pen
        If points.HatchBrush IsNot Nothing Then Part(UBound(Part)).HatchBrush = points.HatchBrush
    End Sub
    Public Sub Clear()
        Erase Part
    End Sub
    Public Function Count() As Integer
        ' Clear leaves Part Nothing, which counts as zero.
        If Part Is Nothing Then Return 0
        Count = UBound(Part) + 1
    End Function
    '****************Convert To Line Segment******************
    Public Function ToLineSegments(Optional ByVal ClosePoly As Boolean = False) As MapLineSegment()
        Dim ls() As MapLineSegment
        ' With no parts the result is Nothing rather than an empty array; callers must check for
        ' it.
        If Part Is Nothing Then Return Nothing
        For Each p As MapPoints In Part
            Dim lss() As MapLineSegment = p.ToLineSegments(ClosePoly)
            For Each ls0 As MapLineSegment In lss
                If ls Is Nothing Then
                    ReDim ls(0)
                Else
                    ReDim Preserve ls(UBound(ls) + 1)
                End If
                ls(UBound(ls)) = ls0
            Next
        Next
        Return ls
    End Function
End Class
End Namespace
