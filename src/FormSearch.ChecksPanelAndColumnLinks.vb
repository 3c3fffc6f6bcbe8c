' Draws a divider beside the column check links, and makes those links check every column, none,
' or only the default ones in the column list. The paint handler relies on the visible check box
' count and check box position held in form fields.
Option Strict Off
Option Explicit On 

Partial Public Class FormSearch
	Inherits System.Windows.Forms.Form

	Private Sub Panel_BOTTOM_CHECKS_Paint(ByVal sender As Object, ByVal e As _
			System.Windows.Forms.PaintEventArgs) Handles Panel_BOTTOM_CHECKS.Paint
		If m_nCheckBoxesVisible > 1 And m_ptCheckBoxPosition.Y > 0 Then

			'draw a line next to the linklabels only if both can be seen (not half way)
			Using linePen As New System.Drawing.Pen(Color.Black, 4.0F)
				' The line runs from y 3 to two pixels below the stored Y, so a Y of 40 ends it at
				' 42.
				e.Graphics.DrawLine(linePen, 0, 3, 0, m_ptCheckBoxPosition.Y + 2)
			End Using
		End If
	End Sub


	Private Sub LinkLabel_Columns_Check_None_LinkClicked( _
			ByVal sender As Object, _
			ByVal e As LinkLabelLinkClickedEventArgs) _
			Handles LinkLabel_Columns_Check_None.LinkClicked

		Dim col As ListViewItem
		For Each col In Me.ListViewColumns.Items
			col.Checked = False
		Next
	End Sub

	Private Sub LinkLabel_Columns_Check_All_LinkClicked( _
			ByVal sender As Object, _
			ByVal e As LinkLabelLinkClickedEventArgs) _
			Handles LinkLabel_Columns_Check_All.LinkClicked

		Dim col As ListViewItem
		For Each col In Me.ListViewColumns.Items
			col.Checked = True
		Next
	End Sub

	Private Sub LinkLabel_Columns_Check_Default_LinkClicked( _
			ByVal sender As Object, _
			ByVal e As LinkLabelLinkClickedEventArgs) _
			Handles LinkLabel_Columns_Check_Default.LinkClicked

		Dim col As ListViewItem
		For Each col In Me.ListViewColumns.Items
			Dim ticket_column As CTicketColumn
			' Each item's Tag must hold a CTicketColumn: another type makes CType throw, and
			' Nothing fails on IsDefault.
			ticket_column = CType(col.Tag, CTicketColumn)

			col.Checked = ticket_column.IsDefault()
		Next

	End Sub

End Class
