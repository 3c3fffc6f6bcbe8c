' Reads, rebuilds and serialises the display order of a ListView's columns.
' GetListViewColumnOrderString calls ListView_GetColumnOrderArray, whose array maps each display
' position to the column index shown there. It then joins that array into a comma-separated
' string. ListView_SetColumnOrderArray takes an array of the same form and applies it by setting
' each column's DisplayIndex.
Imports System.Text
Public Class Win32API
    Public Const LVM_SETCOLUMNORDERARRAY As Integer = 4154
    Public Const LVM_GETCOLUMNORDERARRAY As Integer = 4155
    Declare Auto Function SendMessage Lib "User32.dll" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam() As Integer) As IntPtr
    Public Shared Function ListView_SetColumnOrderArray(ByRef LV As System.Windows.Forms.ListView, ByRef columns() As Integer) As Boolean
        ' columns(i) is the column shown at display position i; it must hold one entry a column.
        If columns.Length < LV.Columns.Count Then Return False
        For i As Integer = 0 To LV.Columns.Count - 1
            LV.Columns(columns(i)).DisplayIndex = i
        Next
        Return True
    End Function
    Public Shared Function ListView_GetColumnOrderArray(ByRef LV As System.Windows.Forms.ListView, ByRef columns() As Integer) As Boolean
        ' Slots are display positions, so a column with Index 0 and DisplayIndex 2 writes 0 into
        ' slot 2; the function returns True in every case.
        Dim iCol(LV.Columns.Count - 1) As Integer
        For Each hdr As System.Windows.Forms.ColumnHeader In LV.Columns
            iCol(hdr.DisplayIndex) = hdr.Index
        Next
        columns = iCol
        Return True
    End Function
    Public Shared Function GetListViewColumnOrderString(ByRef LV As System.Windows.Forms.ListView, ByVal bReturnEmptyStringIfDefaultOrder As Boolean) As String
        If LV.Columns.Count = 0 Then
            Return ""
        End If

        Dim bIsDefaultOrder As Boolean = True       'default
        Dim aiColumns() As Integer = Nothing
        If Not ListView_GetColumnOrderArray(LV, aiColumns) Then
            Return ""
        End If

        Dim i As Integer
        Dim iCol As Integer
        Dim sColOrder As New StringBuilder(64)

        ' For three columns with the first moved to the end, the array is 1,2,0 and the result is
        ' "1,2,0".
        For i = 0 To LV.Columns.Count - 1
            iCol = aiColumns(i)         'this is the actual column number at visible position I
            If sColOrder.Length > 0 Then
                sColOrder.Append(",")
            End If
            sColOrder.Append(iCol.ToString)
            ' A single position holding a column other than its own index marks the order as
            ' changed.
            If iCol <> i Then
                bIsDefaultOrder = False
            End If
        Next i

        If bIsDefaultOrder And bReturnEmptyStringIfDefaultOrder Then
            Return ""
        End If
        Return sColOrder.ToString
    End Function
End Class
Namespace PolyMap
Public Enum shapetypes
    [null] = 0              '        Null shape
    point = 1               '		Point
    polyline = 3            '		PolyLine
    polygon = 5             '		Polygon
    multipoint = 8          '		MultiPoint
End Enum

End Namespace
