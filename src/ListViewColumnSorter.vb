' Orders ListViewItems by the text of one sub-item column, read as text, a number or a date
' according to CompareMethod. SortColumn, Order and CompareMethod are set first, and Compare reads
' them on every call. With the default Order of None, every pair compares equal, so sorting leaves
' the order to the ListView.
Imports System
Imports System.Collections
Imports System.Windows.Forms
Public Class ListViewColumnSorter
    Implements System.Collections.IComparer

    Public Enum ListViewColumnSorterCompareType
        CaseInsensitiveStringCompare = 0
        CaseSensitiveStringCompare = 1
        NumericCompare = 2
        DateTimeCompare = 3
    End Enum

    ' Specify the type of comparison to be made when sorting
    Private m_ComparisonType As ListViewColumnSorterCompareType = ListViewColumnSorterCompareType.CaseInsensitiveStringCompare

    ' Where the column is stored
    Private m_ColumnToSort As Integer = 0
    Private m_OrderOfSort As Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.None

    ' Case Insensitive comparer object
    Private m_ObjectCompare As New CaseInsensitiveComparer

    ''' <summary>
    ''' Scratch values overwritten by each date comparison; they carry nothing from one call to the
    ''' next.
    ''' </summary>
    Private x_Date As Date
    Private y_Date As Date

    ''' <summary>
    ''' Both arguments must be ListViewItems with a sub-item at SortColumn. The column result's sign
    ''' is kept for Ascending, negated for Descending and replaced by 0 otherwise.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim Result As Integer
        Dim ListViewX As ListViewItem
        Dim ListViewY As ListViewItem

        ' Cast the objects to be compared to ListViewItem objects
        ListViewX = CType(x, ListViewItem)
        ListViewY = CType(y, ListViewItem)

        Select Case m_ComparisonType
            Case ListViewColumnSorterCompareType.CaseSensitiveStringCompare
                ' String.Compare uses the current culture and respects case, unlike the default
                ' comparer below.
                Result = String.Compare(ListViewX.SubItems(m_ColumnToSort).Text, ListViewY.SubItems(m_ColumnToSort).Text)

            Case ListViewColumnSorterCompareType.CaseInsensitiveStringCompare
                Result = m_ObjectCompare.Compare(ListViewX.SubItems(m_ColumnToSort).Text, ListViewY.SubItems(m_ColumnToSort).Text)

            Case ListViewColumnSorterCompareType.NumericCompare
                're-parse strings into doubles - compare as numbers 
                Dim x_Num As Double = Val(ListViewX.SubItems(m_ColumnToSort).Text)
                Dim y_Num As Double = Val(ListViewY.SubItems(m_ColumnToSort).Text)
                Result = x_Num.CompareTo(y_Num)

            Case ListViewColumnSorterCompareType.DateTimeCompare
                ' Perform date comparison using value with DateTime types 
                If Not ListViewX.SubItems(m_ColumnToSort).Text.StartsWith("00") Then
                    x_Date = Date.Parse(ListViewX.SubItems(m_ColumnToSort).Text)
                Else
                    x_Date = New Date(1950, 1, 1)
                End If
                If Not ListViewY.SubItems(m_ColumnToSort).Text.StartsWith("00") Then
                    y_Date = Date.Parse(ListViewY.SubItems(m_ColumnToSort).Text)
                Else
                    y_Date = New Date(1950, 1, 1)
                End If

                Result = Date.Compare(x_Date, y_Date)
        End Select

        If m_OrderOfSort = SortOrder.Ascending Then
            ' if order is ascending, return result
            Return Result
        ElseIf m_OrderOfSort = SortOrder.Descending Then
            ' if order is descending, return the negated result
            Return (-Result)
        Else
            ' Otherwise, treat the items as equal
            Return 0
        End If
    End Function

    Public Property SortColumn() As Integer
        Set(ByVal Value As Integer)
            m_ColumnToSort = Value
        End Set

        Get
            Return m_ColumnToSort
        End Get
    End Property

    Public Property Order() As Windows.Forms.SortOrder
        Set(ByVal Value As Windows.Forms.SortOrder)
            m_OrderOfSort = Value
        End Set

        Get
            Return m_OrderOfSort
        End Get
    End Property

    Public Property CompareMethod() As ListViewColumnSorterCompareType
        Set(ByVal Value As ListViewColumnSorterCompareType)
            m_ComparisonType = Value
        End Set

        Get
            Return m_ComparisonType
        End Get
    End Property
End Class
