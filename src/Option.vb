Imports System.Text
''' <summary>
''' Wraps the list view messages that read and set the display order of columns.
''' </summary>
Public Class Win32API
    Public Const LVM_SETCOLUMNORDERARRAY As Integer = 4154
    Public Const LVM_GETCOLUMNORDERARRAY As Integer = 4155
    Declare Auto Function SendMessage Lib "User32.dll" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam() As Integer) As IntPtr
    Public Shared Function ListView_SetColumnOrderArray(ByRef LV As System.Windows.Forms.ListView, ByRef columns() As Integer) As Boolean
        Dim iCount As Integer = LV.Columns.Count
        ' wParam is the column count, so columns must hold at least that many entries; a zero
        ' result means failure.
        Dim iRet As IntPtr = SendMessage(LV.Handle, LVM_SETCOLUMNORDERARRAY, iCount, columns)
        If iRet.ToInt32() = 0 Then
            Return False
        End If
        Return True
    End Function
    Public Shared Function ListView_GetColumnOrderArray(ByRef LV As System.Windows.Forms.ListView, ByRef columns() As Integer) As Boolean
        Dim iCount As Integer = LV.Columns.Count
        ' The VB upper bound makes this iCount + 1 elements; only the first iCount are filled.
        Dim iCol(iCount) As Integer
        Dim iRet As IntPtr = SendMessage(LV.Handle, LVM_GETCOLUMNORDERARRAY, iCount, iCol)
        If iRet.ToInt32() = 0 Then
            Return False
        End If
        columns = iCol
        Return True
    End Function

    ''' <summary>
    ''' Gives original column indexes in display order, e.g. "2,0,1" when column 2 is shown first.
    ''' </summary>
    Public Shared Function GetListViewColumnOrderString(ByRef LV As System.Windows.Forms.ListView, ByVal bReturnEmptyStringIfDefaultOrder As Boolean) As String
        If LV.Columns.Count = 0 Then
            Return ""
        End If

        Dim bIsDefaultOrder As Boolean = True       'default
        Dim aiColumns() As Integer = Nothing
        ' An empty string also means the order could not be read.
        If Not ListView_GetColumnOrderArray(LV, aiColumns) Then
            Return ""
        End If

        Dim i As Integer
        Dim iCol As Integer
        Dim sColOrder As New StringBuilder(64)

        For i = 0 To LV.Columns.Count - 1
            iCol = aiColumns(i)         'this is the actual column number at visible position I
            If sColOrder.Length > 0 Then
                sColOrder.Append(",")
            End If
            sColOrder.Append(iCol.ToString)
            ' Any column away from its own index makes the order non-default.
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
