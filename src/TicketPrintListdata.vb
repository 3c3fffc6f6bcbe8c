Imports System.IO

''' <summary>
''' One print column: its header text, the list subitem it prints, its size and its offset inside a
''' possibly wrapped row.
''' </summary>
Public Class CTicketPrintColumn
	Private m_szName As String
	Private m_nIndex As Integer = 0
	Private m_nHeaderWidth As Integer = 0
	Private m_nHeaderHeight As Integer = 0
	Private m_nDetailWidth As Integer = 0
	Private m_nDetailHeight As Integer = 0
	Private m_nOffset_X As Integer = 0
	Private m_nOffset_Y As Integer = 0

	Public Sub New(ByVal szColumnName As String, ByVal nColumnIndex As Integer)
		m_szName = szColumnName
		m_nIndex = nColumnIndex
	End Sub

	Public Property OffsetX() As Integer
		Get
			Return m_nOffset_X
		End Get
		Set(ByVal Value As Integer)
			m_nOffset_X = Value
		End Set
	End Property

	Public Property OffsetY() As Integer
		Get
			Return m_nOffset_Y
		End Get
		Set(ByVal Value As Integer)
			m_nOffset_Y = Value
		End Set
	End Property

	Public Sub DebugPrint()
	End Sub

	Public Function ColumnName() As String
		Return (m_szName)
	End Function

	Public Function ColumnIndex() As Integer
		Return (m_nIndex)
	End Function

	''' <summary>
	''' The wider of header and detail, plus a gap of 4. Header 60 and detail 85 give 89.
	''' </summary>
	Public Function ColumnWidth() As Integer
		If (m_nHeaderWidth > m_nDetailWidth) Then
			Return (m_nHeaderWidth + 4)
		Else
			Return (m_nDetailWidth + 4)
		End If
	End Function

	' PUBLIC: HeaderColumnHeight
	' PURPOSE: Returns the height of the header row
	Public Function HeaderColumnHeight() As Integer
		Return (m_nHeaderHeight)
	End Function

	' PUBLIC: DetailColumnHeight
	' PURPOSE: Returns the height of the detail row
	Public Function DetailColumnHeight() As Integer
		Return (m_nDetailHeight)
	End Function

	' PUBLIC: UpdateDetailSize
	' PURPOSE: Updates the data detail (row) if necessary
	Public Sub UpdateDetailSize(ByVal nWidth As Integer, ByVal nHeight As Integer)
		' Sizes only grow, so calling this for every row keeps the largest seen. Reset creates new
		' columns rather than shrinking these.
		If (nWidth > m_nDetailWidth) Then m_nDetailWidth = nWidth
		If (nHeight > m_nDetailHeight) Then m_nDetailHeight = nHeight
	End Sub

	' PUBLIC: UpdateHeaderSize
	' PURPOSE: Updates the header column if necessary
	Public Sub UpdateHeaderSize(ByVal nWidth As Integer, ByVal nHeight As Integer)
		If (nWidth > m_nHeaderWidth) Then m_nHeaderWidth = nWidth
		If (nHeight > m_nHeaderHeight) Then m_nHeaderHeight = nHeight
	End Sub

End Class

' CLASS:    CTicketListPrintData
' PURPOSE:
'	Provides all of the Print data needed to render the List to a printer
Public Class CTicketListPrintData

	' MEMBER VARIABLES:
	' Page Layout Variables
	Public m_nPageNumber As Integer
	Public m_nColumnsPerPage As Integer
	Public m_nHeaderHeight As Integer
	Public m_nRowHeight As Integer
	Public m_nRowWidth As Integer
	Public m_nDataPosition As Integer
	''' <summary>
	''' Gap between copies of the row when several fit across one page.
	''' </summary>
	Public m_nColumnSpacer As Integer = 20 ' Hard Coded for now
	Public m_bMultiLineRows As Boolean = False

	'' Font Information Variables
	Public m_FontHeader As Font = Nothing
	Public m_FontDetail As Font = Nothing
	Public m_BrushBlack As Brush = Nothing
	Public m_PRINT_COLUMNS As ArrayList = Nothing

	' CONSTRUCTOR: CTicketListPrintData  --<constructor>--
	' PURPOSE: Initializes the object
	Public Sub New()
		Reset()
	End Sub

	' PUBLIC: Reset
	' PURPOSE: Resets the state of the object.
	Public Sub Reset()
		m_nPageNumber = 0
		m_nColumnsPerPage = 1
		m_nHeaderHeight = 1
		m_nRowHeight = 1
		m_nRowWidth = 1
		m_nDataPosition = 0
		m_bMultiLineRows = False
		Dim nFontSize As Integer = 10

		' Fonts and brush are created once and kept across resets; only the layout values and the
		' column list are cleared.
		If (m_FontHeader Is Nothing) Then
			m_FontHeader = New Font("Courier New", nFontSize, FontStyle.Bold, GraphicsUnit.Point)
		End If
		If (m_FontDetail Is Nothing) Then
			m_FontDetail = New Font("Courier New", nFontSize, FontStyle.Regular, GraphicsUnit.Point)
		End If
		If (m_BrushBlack Is Nothing) Then
			m_BrushBlack = New SolidBrush(Color.Black)
		End If

		If (m_PRINT_COLUMNS Is Nothing) Then
			m_PRINT_COLUMNS = New ArrayList(32)
		End If
		If (m_PRINT_COLUMNS.Count > 0) Then
			m_PRINT_COLUMNS.Clear()
		End If
	End Sub

	' PUBLIC: ComputePageLayout
	' PURPOSE: Computes the page layout
	Public Sub ComputePageLayout(ByVal R As Rectangle)
		' Reset the basic page layout
		m_nColumnsPerPage = 1
		m_bMultiLineRows = False

		' Determine the number of columns per page
		Dim PC As CTicketPrintColumn
		Dim nX As Integer = 0
		Dim nY As Integer = 0

		' Get the Row Height
		PC = CType(m_PRINT_COLUMNS(0), CTicketPrintColumn)
		m_nRowHeight = PC.DetailColumnHeight()
		m_nHeaderHeight = PC.HeaderColumnHeight()

		' STEP ONE:
		'   Set the Column offset information for each column.
		'   Allow column breaks to wrap on a new line
		For Each PC In m_PRINT_COLUMNS
			' Time to wrap?
			If (nX + PC.ColumnWidth() > R.Width) Then
				nX = 0
				nY += PC.HeaderColumnHeight()
				m_nRowHeight += PC.DetailColumnHeight()
				m_nHeaderHeight += PC.HeaderColumnHeight()
				m_bMultiLineRows = True
			End If

			PC.OffsetX = nX
			PC.OffsetY = nY
			nX += PC.ColumnWidth()
		Next

		' STEP TWO:
		'   Save the width of the row
		m_nRowWidth = 0
		For Each PC In m_PRINT_COLUMNS
			' The row width is the furthest right edge on any line, not the width of the last
			' line.
			If (PC.OffsetX + PC.ColumnWidth() > m_nRowWidth) Then
				m_nRowWidth = PC.OffsetX + PC.ColumnWidth()
			End If
		Next

		' STEP THREE:
		'   Determine the max number of Columns per page
		Dim bContinue As Boolean

		m_nColumnsPerPage = 1
		' A second copy is tried only when the row is narrower than half the page. With page 800,
		' row 250 and spacer 20: 520 < 800 gives 2, 790 < 800 gives 3, and 1060 stops, so 3
		' copies.
		bContinue = (m_nRowWidth < (R.Width / 2))
		Do While (bContinue)
			If (((m_nColumnsPerPage + 1) * m_nRowWidth + (m_nColumnsPerPage * m_nColumnSpacer)) < R.Width) Then
				m_nColumnsPerPage += 1
			Else
				bContinue = False
			End If
		Loop
	End Sub

	' PUBLIC: RenderColumnHeaders
	' PURPOSE: Renders the column headers on the page
	Public Function RenderColumnHeaders(ByRef G As Graphics, _
			ByVal nOffsetX As Integer, _
			ByVal nOffsetY As Integer) As Integer
		Dim PC As CTicketPrintColumn
		Dim i As Integer
		Dim nX As Integer
		Dim nY As Integer = nOffsetY
		Dim brushSilver As Brush = New SolidBrush(Color.Silver)
		Dim rcFill As RectangleF = New RectangleF(0, 0, 0, 0)

		' Print the column headers for each column that fits on the page
		nX = nOffsetX
		' Each copy is stepped by row width plus spacer, the same step used to count copies per
		' page.
		For i = 1 To m_nColumnsPerPage
			' Starting with the first column, do not add additional spacing
			If (i > 1) Then
				nX += m_nRowWidth + m_nColumnSpacer
			End If

			' Draw the Gray Background
			rcFill = New RectangleF(nX, nY, m_nRowWidth + 1, m_nHeaderHeight + 1)
			G.FillRectangle(brushSilver, rcFill)

			' Draw the text for the header
			For Each PC In m_PRINT_COLUMNS
				G.DrawString(PC.ColumnName(), m_FontHeader, m_BrushBlack, (nX + PC.OffsetX), (nY + PC.OffsetY))
			Next
		Next

		brushSilver.Dispose()
		Return (m_nHeaderHeight)
	End Function

	' PUBLIC: RenderFirstPageHeader
	' PURPOSE: Renders the first page header
	Public Function RenderFirstPageHeader(ByRef G As Graphics, _
			ByVal szUsername As String, _
			ByVal nOffsetX As Integer, _
			ByVal nOffsetY As Integer, _
			ByVal nPageWidth As Integer, _
			ByVal szCallCenterString As String, _
			ByVal nTicketCount As Integer, _
			ByVal szDescription As String) As Integer

		Dim nY As Integer = nOffsetY
		Dim nX As Integer
		Dim sz As SizeF
		Dim szDate As String
		Dim nCharHeight As Integer

		G.DrawString("TICKET INQUIRY", m_FontHeader, m_BrushBlack, nOffsetX, nY)

		sz = G.MeasureString(szCallCenterString, m_FontHeader)
		' Right-aligned, so its right edge sits on the page's right edge.
		nX = nOffsetX + nPageWidth - sz.Width
		G.DrawString(szCallCenterString, m_FontHeader, m_BrushBlack, nX, nY)

		nCharHeight = sz.Height
		nY += CInt(nCharHeight)

		szDate = String.Format("{0} by {1}", Now.ToString("g"), szUsername)
		G.DrawString(szDate, m_FontDetail, m_BrushBlack, nOffsetX, nY)

		If (nTicketCount = 1) Then
			szDate = "1 Ticket"
		Else
			szDate = String.Format("{0} Tickets", nTicketCount)
		End If
		sz = G.MeasureString(szDate, m_FontDetail)
		nX = nOffsetX + nPageWidth - sz.Width
		G.DrawString(szDate, m_FontDetail, m_BrushBlack, nX, nY)

		' One step clears the date line and the second leaves a blank line. Both steps use the
		' header font's height.
		nY += nCharHeight
		nY += nCharHeight

		If (szDescription.Length > 0) Then
			' Determine the number of chars that can fit on a line
			Dim szOut As String
			Dim nCharsPerLine As Integer

			szDate = "SEARCH CRITERIA: "
			G.DrawString(szDate, m_FontHeader, m_BrushBlack, nOffsetX, nY)

			sz = G.MeasureString(szDate, m_FontHeader)
			nX = nOffsetX + sz.Width
			' Average width of one character of the fixed-pitch font. With width 80 and 400 left,
			' 50 characters fit per line.
			sz = G.MeasureString("ABCDEFGHIJ", m_FontDetail)
			nCharsPerLine = CInt((nOffsetX + nPageWidth - nX) / CInt(sz.Width / 10.0F))

			szOut = HelperFunc.WordWrap(nCharsPerLine, szDescription)

			Dim strReader As StringReader = New StringReader(szOut)
			Dim sLine As String = strReader.ReadLine()

			Do While Not (sLine Is Nothing)
				G.DrawString(sLine, m_FontDetail, m_BrushBlack, nX, nY)
				nY = CInt(nY + sz.Height)
				sLine = strReader.ReadLine()
			Loop
			strReader.Close()
			strReader = Nothing

			nY = CInt(nY + sz.Height)
		End If
		' Y just below the header, where the caller continues drawing.
		Return (nY)
	End Function

	' PUBLIC: RenderDetailRow
	' PURPOSE: Renders the Detail Row
	Public Function RenderDetailRow(ByRef G As Graphics, _
					ByRef LVI As ListViewItem, _
					ByVal nOffsetX As Integer, _
					ByVal nOffsetY As Integer) As Integer

		Dim PC As CTicketPrintColumn

		For Each PC In m_PRINT_COLUMNS
			' Each column's index selects the subitem, so every index must exist in the item's
			' SubItems.
			G.DrawString(LVI.SubItems(PC.ColumnIndex()).Text, m_FontDetail, m_BrushBlack, (nOffsetX + PC.OffsetX), (nOffsetY + PC.OffsetY))
		Next
		Return (m_nRowHeight)
	End Function

End Class
