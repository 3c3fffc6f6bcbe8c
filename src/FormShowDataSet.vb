''' <summary>
''' Lists a DataTable in a ListView: the caller sets m_DATATABLE before the form loads, and on Load
''' the view gets a leading row-number column, one column per table column, and one item per row.
''' </summary>
Public Class FormShowDataSet
    Inherits Form
    Public m_DATATABLE As DataTable = Nothing

    Private Sub FormShowDataSet_Load(ByVal sender As System.Object, ByVal e _
            As System.EventArgs) Handles MyBase.Load
        InitView()
    End Sub

    Private Sub InitView()
        ListView1.Columns.Add("#", 80)
        Dim coltemp As DataColumn
        For Each coltemp In Me.m_DATATABLE.Columns
            ListView1.Columns.Add(coltemp.ColumnName, 80)
        Next
        Dim rowtemp As DataRow
        Dim nCount As Integer = 0
        For Each rowtemp In Me.m_DATATABLE.Rows
            nCount += 1
            Dim itm As ListViewItem
            itm = ListView1.Items.Add(nCount.ToString())
            For Each coltemp In m_DATATABLE.Columns
                itm.SubItems.Add(String.Format("{0}", rowtemp.Item(coltemp.ColumnName)))
            Next
        Next
        Dim col As ColumnHeader
        For Each col In ListView1.Columns
            ' A width of -2 fits each column to its header text, replacing the initial 80.
            col.Width = -2
        Next
    End Sub
End Class
