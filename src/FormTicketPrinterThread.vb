' Prints a batch of tickets on a worker thread. For each selected row it loads the ticket's
' related tables, either from a server batch query or from an archive file, optionally works out a
' map view, then drives a PrintDocument page by page. Start spawns the thread, and Run wires the
' PrintDocument events around PERFORM_PRINT and reports the outcome through events. Because the
' PrintDocument handlers take no custom arguments, the current ticket, its map data, the print
' flags, the text reader and the fonts live in fields. ON_BeginPrint sets these up, ON_PrintPage
' consumes them across pages and ON_EndPrint releases them.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports TicketSearch.PolyMap

Public Class FormTicketPrinterThread


    Private m_Thread As Threading.Thread

	''' <summary>
	''' Job input stored by Start and read throughout: the rows to print, the print flags, the
	''' shared PrintDocument, application data and the cancel flag.
	''' </summary>
	Private m_PARAM As FormTicketPrinterThreadParam = Nothing

	''' <summary>
	''' The ticket and map being printed; PERFORM_PRINT_TICKET sets them just before Print so the
	''' page handlers, which receive only print event arguments, can reach them.
	''' </summary>
	Private m_PRINT_TicketData As CTicketData = Nothing
	Private m_PRINT_MapData As CMapData = Nothing

	''' <summary>
	''' Snapshot of the print options copied from m_PARAM at the start of PERFORM_PRINT; the page
	''' handlers read these fields rather than m_PARAM.
	''' </summary>
	Private m_bPrintTicket As Boolean
	Private m_bPrintTicketDetails As Boolean
	Private m_bPrintTicketDeliveries As Boolean
	Private m_bPrintMemberContacts As Boolean
	Private m_bPrintInHouseComments As Boolean
	Private m_bPrintMap As Boolean

	''' <summary>
	''' The formatted ticket text and a reader over it; the reader's position carries over between
	''' PrintPage calls, which is how text continues onto the next page.
	''' </summary>
	Private m_szPrintTicketText As String
	Private m_SR_TicketText As StringReader = Nothing
	Private m_FontHeader As Font = Nothing
	Private m_FontDetail As Font = Nothing
	''' <summary>
	''' Line heights in page graphics units; 16 is only a starting value, replaced by a measurement
	''' on the first page of each document.
	''' </summary>
	Private m_nFontDetailHeight As Integer = 16
	Private m_nFontHeaderHeight As Integer = 16
	''' <summary>
	''' Page counter within the current document, reset in ON_BeginPrint and incremented at the top
	''' of each PrintPage call.
	''' </summary>
	Private m_nPrintPage As Integer = 0

    ''' <summary>
    ''' Events are raised from the worker thread, so their handlers run on that thread and any UI
    ''' work in them has to be marshalled to the UI thread. ProgressUpdate reports a 1-based
    ''' position, so the last ticket reports nCurrent equal to nTotal.
    ''' </summary>
    Public Event Started() '-- Started
    Public Event ProgressUpdate(ByVal nCurrent As Integer, ByVal nTotal As Integer)
    Public Event StatusUpdate(ByVal szStatus As String)
    Public Event Stopped(ByVal bSuccess As Boolean)

    ''' <summary>
    ''' Stores the parameters before creating the thread so Run sees them; returns immediately while
    ''' printing continues on the new thread.
    ''' </summary>
    Public Sub Start(ByVal theParam As FormTicketPrinterThreadParam)

        m_PARAM = theParam

        Dim theThread As Threading.ThreadStart = New Threading.ThreadStart(AddressOf Run)
        m_Thread = New Threading.Thread(theThread)
        m_Thread.Name = "Init_Thread"
        m_Thread.Start()

    End Sub

    ''' <summary>
    ''' Thread body. Handlers are attached only for the duration of this run and removed afterwards,
    ''' so the shared PrintDocument does not keep calling into this instance later. An exception
    ''' from PERFORM_PRINT is turned into a False result, so Stopped is raised on both success and
    ''' failure.
    ''' </summary>
    Public Sub Run()

		Dim bResult As Boolean

        bResult = False

        RaiseEvent Started()

        AddHandler m_PARAM.m_PrintDocument.PrintPage, AddressOf ON_PrintPage
        AddHandler m_PARAM.m_PrintDocument.BeginPrint, AddressOf ON_BeginPrint
        AddHandler m_PARAM.m_PrintDocument.EndPrint, AddressOf ON_EndPrint

        Try

            bResult = PERFORM_PRINT()

		Catch ex As Exception

            ' The last error keeps message, source and stack trace together so the full detail is
            ' available after the run.
            m_PARAM.m_AppData.m_szLastError = ex.Message & vbCrLf & vbCrLf & ex.Source & vbCrLf & vbCrLf & ex.StackTrace
			' The message box blocks this worker thread until it is dismissed, so Stopped is
			' raised only afterwards.
			MsgBox(m_PARAM.m_AppData.m_szLastError, MsgBoxStyle.OkOnly Or MsgBoxStyle.MsgBoxSetForeground)
			bResult = False

		End Try

        RemoveHandler m_PARAM.m_PrintDocument.PrintPage, AddressOf ON_PrintPage
        RemoveHandler m_PARAM.m_PrintDocument.BeginPrint, AddressOf ON_BeginPrint
        RemoveHandler m_PARAM.m_PrintDocument.EndPrint, AddressOf ON_EndPrint

		RaiseEvent Stopped(bResult)

	End Sub

    ''' <summary>
    ''' Writes szText to a file, appending or overwriting per bAppend and adding a line terminator
    ''' when bAddCrLf is True; any exception from opening or writing yields False instead of
    ''' propagating.
    ''' </summary>
    Private Function WriteFile(ByVal szFilename As String, ByVal bAppend As Boolean, ByVal bAddCrLf As Boolean, ByRef szText As String) As Boolean

		Dim STR As StreamWriter

		Try

			STR = New StreamWriter(szFilename, bAppend)

			If (bAddCrLf = True) Then
				STR.WriteLine(szText)
			Else
				STR.Write(szText)
			End If

			STR.Close()

		Catch ex As Exception

			Return False

		End Try

		Return True

	End Function

	''' <summary>
	''' Loops over the selected rows, raising progress before each one and checking the cancel flag
	''' before loading. A set flag shows one message and stops the loop, leaving earlier tickets
	''' already printed. Rows whose data cannot be loaded are skipped without a message, and the
	''' result is True whether the loop finishes or is cancelled.
	''' </summary>
	Public Function PERFORM_PRINT() As Boolean

		Dim DR As DataRow = Nothing
		Dim theMD As New CMapData()

		Dim nTotal As Integer = m_PARAM.m_TicketsDR.Count
		Dim nCurrent As Integer = 0

		Dim TD As CTicketData = Nothing

		' The flags are copied into fields before any printing because ON_BeginPrint and
		' ON_PrintPage read the fields, not m_PARAM.
		m_bPrintTicket = m_PARAM.m_bPrintTicket
		m_bPrintTicketDetails = m_PARAM.m_bPrintDetails
		m_bPrintTicketDeliveries = m_PARAM.m_bPrintDeliveries
		m_bPrintMemberContacts = m_PARAM.m_bPrintMemberContacts
		m_bPrintInHouseComments = m_PARAM.m_bPrintInHouseComments
		m_bPrintMap = m_PARAM.m_bPrintMap

		For Each DR In m_PARAM.m_TicketsDR

			nCurrent = nCurrent + 1
			RaiseEvent ProgressUpdate(nCurrent, nTotal)

			If (m_PARAM.m_bCancelOperation = False) Then

				TD = LOAD_TICKET_DATA(DR)

				If (TD Is Nothing = False) Then

					' One CMapData is reused for every ticket and reset first, so one ticket's map
					' never carries into the next; a ticket without a map left it Nothing.
					If (theMD Is Nothing) Then theMD = New CMapData() Else theMD.Reset()

					' With the map option off, theMD stays reset but not Nothing; ON_PrintPage
					' still skips the map because it also checks m_bPrintMap.
					If (m_bPrintMap = True) Then
						If (GET_MAP_DATA(TD, theMD) = False) Then theMD = Nothing
					End If

					PERFORM_PRINT_TICKET(TD, theMD)

				End If


			Else

                MsgBox("Printing Cancelled", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxSetForeground)
                Exit For

            End If

		Next

		Return True

	End Function

	''' <summary>
	''' Runs szSQL against the source selected in app data. Server errors are caught and their
	''' message stored in m_szLastError; archive failures copy the archive's LastError. A DataSet
	''' with no tables is disposed and treated like a failure, so callers only need to test for
	''' Nothing, and an unrecognised source also returns Nothing.
	''' </summary>
	Function GET_DATA_SET(ByRef szSQL As String) As DataSet

		Dim ds As DataSet = Nothing
		Dim szError As String = ""

		Select Case m_PARAM.m_AppData.DataSource

			Case AppData.SearchDataSource.MainServer
				Try : ds = m_PARAM.m_AppData.m_Lanletra.GetSqlDs(szSQL, False)
                Catch ex As Exception : ds = Nothing : m_PARAM.m_AppData.m_szLastError = ex.Message : End Try

			Case AppData.SearchDataSource.LongTermServer
				Try : ds = m_PARAM.m_AppData.m_LanletraLTS.GetSqlDs(szSQL, False)
                Catch ex As Exception : ds = Nothing : m_PARAM.m_AppData.m_szLastError = ex.Message : End Try

            Case AppData.SearchDataSource.ArchiveFile
                ds = m_PARAM.m_AppData.ArchiveFile.GetDataSet(szSQL)
                If (ds Is Nothing) Then m_PARAM.m_AppData.m_szLastError = m_PARAM.m_AppData.ArchiveFile.LastError

            Case Else
				'-- No SQL
        End Select

		If (ds Is Nothing = True OrElse ds.Tables.Count = 0) Then
			If (ds Is Nothing = False) Then ds.Dispose()
			ds = Nothing
		End If

		Return ds

	End Function

	''' <summary>
	''' Builds one batch of eleven SELECT statements for a ticket and revision and runs it as a
	''' single DataSet, so result table n always belongs to the same section. Unavailable optional
	''' sections are replaced by "SELECT 1;" to hold their slot: without Ticket_Updates, table 4 is
	''' a one-value placeholder and vertices still arrive as table 5. The conditions used when
	''' reading tables 4 to 10 repeat the ones used when building, so both halves must change
	''' together.
	''' </summary>
	Private Function LOAD_TICKET_DATA_LANLETRA(ByRef DR As DataRow) As CTicketData

		Dim szTicket, szRevision, szOriginalTicket As String
        Dim szTable As String = ""

		szTicket = CStr(DR("ticket"))
		szRevision = CStr(DR("revision"))

		szOriginalTicket = ""

        If (IsDBNull(DR("original_ticket")) = False) Then
            szOriginalTicket = CStr(DR("original_ticket")).Trim
        End If

        Dim TD As New CTicketData

		Dim SB As New StringBuilder(4096)
		Dim DS As DataSet = Nothing

        RaiseEvent StatusUpdate(String.Format("Loading Ticket {0}-{1}", szTicket, szRevision))

		' Single quotes are doubled only after the status message is raised, so the message shows
		' the values unchanged while the SQL literals get the escaped form.
		szTicket = szTicket.Replace("'", "''")
		szRevision = szRevision.Replace("'", "''")
		szOriginalTicket = szOriginalTicket.Replace("'", "''")

		'-- Ticket --
		szTable = String.Format("SELECT * FROM {0}[Tickets] WITH (INDEX([ticket])) WHERE [ticket] = '{1}' AND [revision] = '{2}';", m_PARAM.m_szLTSDB, szTicket, szRevision)
		SB.Append(szTable)

		'-- Ticket Members --
		szTable = String.Format("SELECT TM.*, M.[code], M.[name], M.[description] FROM {0}[Ticket_Members] TM, {0}[Members] M WHERE [ticket] = '{1}' AND [revision] = '{2}' AND TM.[member_id] = M.[member_id] ORDER BY M.[code];", m_PARAM.m_szLTSDB, szTicket, szRevision)
		SB.Append(szTable)

		'-- Ticket Deliveries --
		szTable = String.Format("SELECT TD.*, M.[code], M.[name] FROM {0}[Ticket_Deliveries] TD, {0}[Members] M WHERE [ticket] = '{1}' AND [revision] = '{2}' AND TD.[member_id] = M.[member_id] ORDER BY M.[code];", m_PARAM.m_szLTSDB, szTicket, szRevision)
		SB.Append(szTable)

        '-- Ticket Polygons --
        szTable = String.Format("SELECT * FROM {0}[Ticket_Polygons] WHERE [ticket] = '{1}' AND [revision] = '{2}' ORDER BY [name];", m_PARAM.m_szLTSDB, szTicket, szRevision)
		SB.Append(szTable)

		'-- Ticket Updates --	
		If m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Updates", m_PARAM.m_szLTSDB) Then
			szTable = String.Format("SELECT * FROM {0}[Ticket_Updates] WHERE [old_ticket] = '{1}' ORDER BY [updated];", m_PARAM.m_szLTSDB, szOriginalTicket)
			SB.Append(szTable)
		Else
			SB.Append("SELECT 1;")
		End If

        '-- Vertexes --
        If m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Shape_Vertices", m_PARAM.m_szLTSDB) Then

            szTable = String.Format("SELECT * FROM {0}[Ticket_Shape_Vertices] WHERE [ticket] = '{1}' AND [revision] = '{2}' ORDER BY [ticket], [revision], [sequence];", m_PARAM.m_szLTSDB, szTicket, szRevision)
            SB.Append(szTable)

        Else

            SB.Append("SELECT 1;")

        End If

		'-- Verifies --
        If m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Verifies", m_PARAM.m_szLTSDB) Then

            szTable = String.Format("SELECT * FROM {0}[Ticket_Verifies] WHERE [ticket] = '{1}' AND [revision] = '{2}' ORDER BY [revision], [verified];", m_PARAM.m_szLTSDB, szTicket, szRevision)
            SB.Append(szTable)

        Else

            SB.Append("SELECT 1;")

        End If

        '-- Appointments --
        If m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Appointments", m_PARAM.m_szLTSDB) Then

            szTable = String.Format("SELECT TA.*, M.[code], M.[name] FROM {0}[Ticket_Appointments] TA, {0}[Members] M WHERE [ticket] = '{1}' AND [revision] = '{2}' AND TA.[member_id] = M.[member_id] ORDER BY M.[code], TA.[appointment_date];", m_PARAM.m_szLTSDB, szTicket, szRevision)
            SB.Append(szTable)

        Else

            SB.Append("SELECT 1;")

        End If

        '-- Responses --
        If (m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Responses", m_PARAM.m_szLTSDB) And m_PARAM.m_AppData.m_szCenterName <> "JULIE") Then

            szTable = String.Format("SELECT TR.*, M.[code], M.[name] FROM {0}[Ticket_Responses] TR, {0}[Members] M WHERE [ticket] = '{1}' AND TR.[member_id] = M.[member_id] ORDER BY M.[code], TR.[revision], TR.[responded];", m_PARAM.m_szLTSDB, szTicket)
            SB.Append(szTable)

        Else

            SB.Append("SELECT 1;")

        End If

        '-- Member Contacts --
        If (m_PARAM.m_AppData.m_szCenterName = "UTAH") Then

            SB.Append("SELECT M.[code], M.[name], M.[description], MC.[phone]")
            SB.AppendFormat(" FROM {0}[Members] M LEFT OUTER JOIN {0}[Member_Contacts] MC ON M.[member_id] = MC.[member_id] AND MC.[contact_type]='RCVR'", m_PARAM.m_szLTSDB)
            SB.AppendFormat(" WHERE M.[member_id] IN (SELECT [member_id] FROM {0}[Ticket_Members] WHERE [ticket]='{1}' and [revision]='{2}' AND [show]=1)", m_PARAM.m_szLTSDB, szTicket, szRevision)
            SB.Append(" ORDER BY M.[code];")

        Else

            SB.Append("SELECT 1;")

        End If

        '-- Places --
        If (m_PARAM.m_AppData.m_szCenterName = "OUPS" And m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Places", "")) Then

            SB.AppendFormat("SELECT * FROM {0}[Ticket_Places] WHERE [ticket]='{1}' and [revision]='{2}';", m_PARAM.m_szLTSDB, szTicket, szRevision)

        Else

            SB.AppendFormat("SELECT 1;")

        End If

		' Tries the whole batch up to four times, sleeping 1250 ms after each failed attempt
		' including the last, so a ticket that never loads costs about five seconds before Nothing
		' is returned.
		For nIndex As Integer = 1 To 4
            TD.m_DS = GET_DATA_SET(SB.ToString)
            If (TD.m_DS Is Nothing = False) Then Exit For
            Threading.Thread.Sleep(1250)
        Next

		If (TD.m_DS Is Nothing) Then Return Nothing

		' Tables 0 to 3 are read unconditionally because their statements are always in the batch.
		TD.m_DT_Ticket = TD.m_DS.Tables(0)
		TD.m_DT_Ticket_Members = TD.m_DS.Tables(1)
		TD.m_DT_Ticket_Deliveries = TD.m_DS.Tables(2)
        TD.m_DT_Ticket_Polygons = TD.m_DS.Tables(3)

		If m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Updates", m_PARAM.m_szLTSDB) Then TD.m_DT_Ticket_Updates = TD.m_DS.Tables(4)

        If m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Shape_Vertices", m_PARAM.m_szLTSDB) Then TD.m_DT_Ticket_Shape_Vertices = TD.m_DS.Tables(5)

        If m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Verifies", m_PARAM.m_szLTSDB) Then TD.m_DT_Ticket_Verifies = TD.m_DS.Tables(6)

		If m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Appointments", m_PARAM.m_szLTSDB) Then TD.m_DT_Ticket_Appointments = TD.m_DS.Tables(7)

		If (m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Responses", m_PARAM.m_szLTSDB) And m_PARAM.m_AppData.m_szCenterName <> "JULIE") Then TD.m_DT_Ticket_Responses = TD.m_DS.Tables(8)

        If (m_PARAM.m_AppData.m_szCenterName = "UTAH") Then TD.m_DT_Member_Contacts = TD.m_DS.Tables(9)

        If (m_PARAM.m_AppData.m_szCenterName = "OUPS" And m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Places", "")) Then TD.m_DT_Ticket_Places = TD.m_DS.Tables(10)


		Return TD

	End Function


	''' <summary>
	''' Archive counterpart: each section is its own query, and a failing or empty result just
	''' leaves that table Nothing. Unlike the server path it never returns Nothing, so a ticket
	''' whose every query fails is still passed on to printing. Updates and vertices are queried
	''' without checking that their tables exist; a failure there only leaves those fields unset.
	''' </summary>
	Private Function LOAD_TICKET_DATA_ARCHIVE(ByRef DR As DataRow) As CTicketData

		Dim szTicket, szRevision, szOriginalTicket As String
        Dim szTable As String = ""

		szTicket = CStr(DR("ticket"))
		szRevision = CStr(DR("revision"))

		szOriginalTicket = ""

        If (IsDBNull(DR("original_ticket")) = False) Then szOriginalTicket = CStr(DR("original_ticket")).Trim

        Dim DS As DataSet = Nothing
		Dim TD As New CTicketData

        RaiseEvent StatusUpdate(String.Format("Loading Ticket {0}-{1}", szTicket, szRevision))

		szTicket = szTicket.Replace("'", "''")
		szRevision = szRevision.Replace("'", "''")
		szOriginalTicket = szOriginalTicket.Replace("'", "''")

		'-- Ticket --
		szTable = String.Format("SELECT * FROM [Tickets] WHERE [ticket] = '{0}' AND [revision] = '{1}';", szTicket, szRevision)
		DS = GET_DATA_SET(szTable)
		If (DS Is Nothing = False AndAlso DS.Tables.Count > 0) Then TD.m_DT_Ticket = DS.Tables(0)

		'-- Ticket Members --
		szTable = String.Format("SELECT TM.*, M.[code], M.[name], M.[description] FROM [Ticket_Members] TM, [Members] M WHERE [ticket] = '{0}' AND [revision] = '{1}' AND TM.[member_id] = M.[member_id] ORDER BY M.[code];", szTicket, szRevision)
		DS = GET_DATA_SET(szTable)
		If (DS Is Nothing = False AndAlso DS.Tables.Count > 0) Then TD.m_DT_Ticket_Members = DS.Tables(0)

		'-- Ticket Deliveries --
		szTable = String.Format("SELECT TD.*, M.[code], M.[name] FROM [Ticket_Deliveries] TD, [Members] M WHERE [ticket] = '{0}' AND [revision] = '{1}' AND TD.[member_id] = M.[member_id] ORDER BY M.[code];", szTicket, szRevision)
		DS = GET_DATA_SET(szTable)
		If (DS Is Nothing = False AndAlso DS.Tables.Count > 0) Then TD.m_DT_Ticket_Deliveries = DS.Tables(0)

		'-- Ticket Polygons --
		szTable = String.Format("SELECT * FROM [Ticket_Polygons] WHERE [ticket] = '{0}' AND [revision] = '{1}' ORDER BY [name];", szTicket, szRevision)
		DS = GET_DATA_SET(szTable)
		If (DS Is Nothing = False AndAlso DS.Tables.Count > 0) Then TD.m_DT_Ticket_Polygons = DS.Tables(0)

		'-- Ticket Updates --	
		szTable = String.Format("SELECT * FROM [Ticket_Updates] WHERE [old_ticket] = '{0}' ORDER BY [updated];", szOriginalTicket)
		DS = GET_DATA_SET(szTable)
		If (DS Is Nothing = False AndAlso DS.Tables.Count > 0) Then TD.m_DT_Ticket_Updates = DS.Tables(0)

		'-- Vertexes --
		szTable = String.Format("SELECT * FROM [Ticket_Shape_Vertices] WHERE [ticket] = '{0}' AND [revision] = '{1}' ORDER BY [ticket], [revision], [sequence];", szTicket, szRevision)
		DS = GET_DATA_SET(szTable)
		If (DS Is Nothing = False AndAlso DS.Tables.Count > 0) Then TD.m_DT_Ticket_Shape_Vertices = DS.Tables(0)

		'-- Verifies --
		If m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Verifies", "") Then
			szTable = String.Format("SELECT * FROM [Ticket_Verifies] WHERE [ticket] = '{0}' AND [revision] = '{1}' ORDER BY [revision], [verified];", szTicket, szRevision)
			DS = GET_DATA_SET(szTable)
			If (DS Is Nothing = False AndAlso DS.Tables.Count > 0) Then TD.m_DT_Ticket_Verifies = DS.Tables(0)
		End If

		'-- Appointments --
		If m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Appointments", "") Then
            szTable = String.Format("SELECT TA.*, M.[code], M.[name] FROM [Ticket_Appointments] TA, [Members] M WHERE [ticket] = '{0}' AND [revision] = '{1}' AND TA.[member_id] = M.[member_id] ORDER BY M.[code], TA.[appointment_date];", szTicket, szRevision)
            DS = GET_DATA_SET(szTable)
            If (DS Is Nothing = False AndAlso DS.Tables.Count > 0) Then TD.m_DT_Ticket_Appointments = DS.Tables(0)
        End If

        '-- Responses --
        If (m_PARAM.m_AppData.HAVE_TICKET_TABLE("Ticket_Responses", "") And m_PARAM.m_AppData.m_szCenterName <> "JULIE") Then
            szTable = String.Format("SELECT TR.*, M.[code], M.[name] FROM [Ticket_Responses] TR, [Members] M WHERE [ticket] = '{0}' AND TR.[member_id] = M.[member_id] ORDER BY M.[code], TR.[revision], TR.[responded];", szTicket)
            DS = GET_DATA_SET(szTable)
            If (DS Is Nothing = False AndAlso DS.Tables.Count > 0) Then TD.m_DT_Ticket_Responses = DS.Tables(0)
        End If

        '-- Member Contacts --
        If (m_PARAM.m_AppData.m_szCenterName = "UTAH" And m_PARAM.m_AppData.HAVE_TICKET_TABLE("Member_Contacts", "")) Then

            Dim SB As New StringBuilder(2048)
            SB.Append("SELECT M.[code], M.[name], M.[description], MC.[phone]")
            SB.Append(" FROM [Members] M LEFT OUTER JOIN [Member_Contacts] MC ON M.[member_id] = MC.[member_id] AND MC.[contact_type]='RCVR'")
            SB.AppendFormat(" WHERE M.[member_id] IN (SELECT [member_id] FROM [Ticket_Members] WHERE [ticket]='{0}' and [revision]='{1}' AND [show]=1)", szTicket, szRevision)
            SB.Append(" ORDER BY M.[code];")
            szTable = SB.ToString
            DS = GET_DATA_SET(szTable)
            If (DS Is Nothing = False AndAlso DS.Tables.Count > 0) Then TD.m_DT_Member_Contacts = DS.Tables(0)

        End If

		Return TD

	End Function

	''' <summary>
	''' Chooses the loader by data source; both server kinds share the batch loader, which prefixes
	''' tables with m_PARAM.m_szLTSDB. Any other source yields Nothing, which PERFORM_PRINT treats
	''' as a skipped ticket.
	''' </summary>
	Public Function LOAD_TICKET_DATA(ByRef DR As DataRow) As CTicketData

		Select Case m_PARAM.m_AppData.DataSource

			Case AppData.SearchDataSource.MainServer, AppData.SearchDataSource.LongTermServer
                Return LOAD_TICKET_DATA_LANLETRA(DR)

            Case AppData.SearchDataSource.ArchiveFile
                Return LOAD_TICKET_DATA_ARCHIVE(DR)

            Case Else
                Return Nothing
        End Select

	End Function

	''' <summary>
	''' Fills MD and picks the view in priority order: the union of the ticket's grids, else the
	''' drawn shape's extent, else a street lookup, else a county view. Every branch returns True.
	''' Grids and shape are both loaded when present, so the shape is still drawn over a grid-based
	''' view.
	''' </summary>
	Public Function GET_MAP_DATA(ByRef TD As CTicketData, ByRef MD As CMapData) As Boolean

		Dim szState As String = TD.GetTicketState()
		Dim szCounty As String = TD.GetTicketCounty(True)
		Dim szGrids As String = TD.GetTicketGridList(True, TD.GetTicketFIPS_ST())
		Dim szShape As String

        ' The grid list is space-separated; for "A1 B2" the loop builds " or name='A1' or
        ' name='B2'", and Substring(4) drops the leading " or " to leave the filter clause.
        If (szGrids.Length > 0) Then

            Dim szNames As String = ""
            For Each Name As String In szGrids.Trim.Split(" ")
                szNames = szNames & " or name='" & Name.Replace("'", "''") & "'"
            Next
            szNames = szNames.Substring(4) ' or name='ABC'
            Dim szResults As String = m_PARAM.m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & szState & ";" & szCounty & ";grids;name;" & szNames & " order by name;False", True)
            ' The reply is semicolon-separated: "OK" first, then one shape definition per token,
            ' each of which becomes a MapPoly.
            Dim aryTokens() As String = szResults.Split(";")

            If (aryTokens.Length > 1 AndAlso aryTokens(0) = "OK" AndAlso aryTokens(1).Trim.Length > 0) Then

                Dim mapgrid As MapPoly

                For index As Integer = 1 To aryTokens.Length - 1

                    mapgrid = New MapPoly(aryTokens(index))
                    mapgrid.Pen = New Pen(Color.Orange, 3.0)
                    mapgrid.HatchBrush = New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.Percent20, Color.Orange, Color.Transparent)

                    Try

                        ' Collection keys must be unique, so a grid whose name is already present
                        ' makes Add throw; the empty Catch drops that duplicate and carries on.
                        If (MD.theGrids Is Nothing) Then MD.theGrids = New Collection
                        MD.theGrids.Add(mapgrid, mapgrid.Name)

                    Catch ex As Exception

                    End Try

                Next

            End If

        End If

        szShape = TD.GetTicketShapeVertexString()

        If (szShape.Length > 0) Then

            MD.theShape = New MapPoly(szShape)
            MD.theShape.Pen = New Pen(Color.Blue, 3.0)
            MD.theShape.HatchBrush = New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.Percent20, Color.Blue, Color.Transparent)

        End If

        If Not MD.theGrids Is Nothing AndAlso MD.theGrids.Count > 0 Then

            ' The extent starts from the first grid (Collection indexes from 1) and grows to cover
            ' each grid.
            MD.theExtent = New MapRect(MD.theGrids.Item(1).extent)
            For Each mg As MapPoly In MD.theGrids
                MD.theExtent = MD.theExtent.Add(mg.Extent)
            Next
            ' Altitude is the extent height in miles times 1609.344 with a 1.2 factor, at least
            ' 500: a 0.5-mile extent gives 0.5 × 1609.344 × 1.2 ≈ 966.
            MD.nAltitude = Math.Max(500, Math.Round(MD.theExtent.HeightInMiles * 1609.344 * 1.2))
            MD.szMappingMethod = "GRID"
            Return True

        ElseIf (MD.theShape Is Nothing = False) Then '-- we at least have a shape, use that extent

            MD.theExtent = New MapRect(MD.theShape.Extent)
            MD.nAltitude = Math.Max(500, Math.Round(MD.theExtent.HeightInMiles * 1609.344 * 1.2))
            MD.szMappingMethod = "SHAPE"
            Return (True)

        ElseIf (STREET_LOOKUP(TD, MD) = True) Then

            MD.szMappingMethod = "LOOKUP"
            Return True

        Else

            ' With no usable geometry, a zero extent and altitude -1 are passed on to the map
            ' request as they are.
            MD.szMappingMethod = "COUNTY"
            MD.theExtent = New MapRect(0, 0, 0, 0, "")
            MD.nAltitude = -1
            Return True

        End If


	End Function

	''' <summary>
	''' Looks up road segments for the ticket's street, first by m_abbr.ful, then by m_abbr.nme, and
	''' returns False on a blank street or when neither search yields results. Without an address,
	''' only a single matching segment is highlighted. With an address that parses as a whole
	''' number, the first sorted segment whose range contains it is highlighted. If no branch
	''' returns, the function ends with its default False.
	''' </summary>
	Public Function STREET_LOOKUP(ByRef TD As CTicketData, ByRef MD As CMapData) As Boolean

		Dim szState As String = TD.GetTicketState()
		Dim szCounty As String = TD.GetTicketCounty(True).Trim
		Dim szStreet As String = TD.GetTicketStreet().Trim
		Dim szAddress As String = TD.GetTicketAddress().Trim

		If (szStreet.Length = 0) Then Return False

		Dim mapStreets As New CQuickMapData()
		mapStreets.m_abbr.abbr(szStreet)

        Dim szResults As String = m_PARAM.m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & szState & ";" & szCounty & ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fullname='" & mapStreets.m_abbr.ful.Replace("'", "''") & "';True", True)
        Dim aryTokens As String() = szResults.Split(";")

		If (aryTokens.Length <= 1 OrElse aryTokens(0) <> "OK" OrElse aryTokens(1).Trim.Length = 0) Then

            szResults = m_PARAM.m_AppData.m_Lanletra.GetCommand("QMBulk;searchshapes;" & szState & ";" & szCounty & ";roads;fullname:fraddl:toaddl:fraddr:toaddr;fename='" & mapStreets.m_abbr.nme.Replace("'", "''") & "';True", True)
            aryTokens = szResults.Split(";")

            If (aryTokens.Length <= 1 OrElse aryTokens(0) <> "OK" OrElse aryTokens(1).Trim.Length = 0) Then
                Return False
            End If

        End If

		Dim aryStreets As New ArrayList
        ' fullname:fraddl:toaddl:fraddr:toaddr
        For index As Integer = 1 To aryTokens.Length - 1
            aryStreets.Add(aryTokens(index))
		Next
		' Sorting the raw result strings puts segments in text order, which decides both the
		' numbered names below and which of several matching segments wins.
		aryStreets.Sort()

		mapStreets.m_StreetsList = New Collection

		Dim street As MapLine

		Dim street2 As MapLine

		For Index As Integer = 0 To aryStreets.Count - 1
			street = New MapLine(CStr(aryStreets(Index)))
            ' Keys are numbered "1) ", "2) " and so on, so segments sharing a name still get
            ' distinct Collection keys.
            street.Name = CStr(Index + 1).ToString & ") " & aryStreets(Index).Split(",")(0)
			mapStreets.m_StreetsList.Add(street, street.Name)
		Next

		If szAddress.Length = 0 Then

			If (mapStreets.m_StreetsList.Count = 1) Then

				street2 = mapStreets.m_StreetsList.Item(1)
				MD.theHighlight.Add(street2)
				MD.theExtent = street2.Extent
				' Altitude is the height in miles times 5280 with a floor of 1000: a 0.1-mile
				' extent gives 528, raised to 1000.
				MD.nAltitude = street2.Extent.HeightInMiles * 5280
				If (MD.nAltitude < 1000) Then MD.nAltitude = 1000
                Return True

			End If

		Else

			Dim nAddress As Long
            If (Long.TryParse(szAddress, nAddress) = False) Then Return False

            For Index As Integer = 0 To aryStreets.Count - 1
                ' Fields are the colon-separated values before the first comma of the segment
                ' string.
                Dim linevals() As String = aryStreets(Index).Split(",")(0).Split(":")
                ' Each range is tested in both directions so it matches whether the from value is
                ' below or above the to value: with 198 and 100 in fields 2 and 3, address 150
                ' matches through the third test.
                If (nAddress >= CDbl(linevals(2)) And nAddress <= CDbl(linevals(3))) Or (nAddress >= CDbl(linevals(4)) And nAddress <= CDbl(linevals(5))) Or (nAddress >= CDbl(linevals(3)) And nAddress <= CDbl(linevals(2))) Or (nAddress >= CDbl(linevals(5)) And nAddress <= CDbl(linevals(4))) Then
                    street = New MapLine(CStr(aryStreets(Index)))
                    MD.theHighlight.Add(street)
                    MD.theExtent = street.Extent
                    MD.nAltitude = street.Extent.HeightInMiles * 5280
                    If (MD.nAltitude < 1000) Then MD.nAltitude = 1000
                    Return True
                End If
            Next Index
        End If

    End Function
	''' <summary>
	''' Hands the ticket and map to the print handlers through fields, then Print runs the whole
	''' document synchronously on this thread; StandardPrintController prints without a progress
	''' dialog. Billing logging runs after printing, and any error from it is ignored so it cannot
	''' stop the batch.
	''' </summary>
	Public Function PERFORM_PRINT_TICKET(ByRef TD As CTicketData, ByRef MD As CMapData) As Boolean

		m_PRINT_TicketData = TD
		m_PRINT_MapData = MD

        m_PARAM.m_PrintDocument.DocumentName = String.Format("Ticket {0}-{1}", TD.GetTicketNumber(), TD.GetTicketRevision())

        m_PARAM.m_PrintDocument.PrintController = New StandardPrintController
        m_PARAM.m_PrintDocument.Print()

        If (m_PARAM.m_AppData.m_bBilling_Logged = True) Then
			Try : LOG_TICKET_PRINTED(TD) : Catch ex As Exception : End Try
		End If

	End Function
	''' <summary>
	''' Records one printed ticket through a stored procedure, only for the long-term server with
	''' billing logging on. The database prefix loses its brackets and dots, so "[LTS]." is passed
	''' as "LTS". Every value has its single quotes doubled, and the returned DataSet is disposed at
	''' once since only the side effect matters.
	''' </summary>
	Private Sub LOG_TICKET_PRINTED(ByRef TD As CTicketData)

		'-- EXEC TicketSearch_LogTicketPrint '{0}','{1}','{2}','{3}','{4}','{5}'

		If (m_PARAM.m_AppData.DataSource <> AppData.SearchDataSource.LongTermServer) Then Exit Sub
		If (m_PARAM.m_AppData.m_bBilling_Logged = False) Then Exit Sub

		Dim ds As DataSet
		Dim szSQL As String
		Dim szCompany As String
		Dim szContact As String
		Dim szLTSDB As String = m_PARAM.m_szLTSDB.Replace("[", "").Replace("]", "").Replace(".", "").Replace("'", "''")
		Dim szTicket As String = Replace(TD.GetTicketNumber(), "'", "''")
		Dim szRevision As String = Replace(TD.GetTicketRevision(), "'", "''")

		szCompany = m_PARAM.m_AppData.m_szBilling_CompanyName.Replace("'", "''")
		szContact = m_PARAM.m_AppData.m_szBilling_ContactName.Replace("'", "''")

		szSQL = String.Format("EXEC TicketSearch_LogTicketPrint '{0}','{1}','{2}','{3}','{4}','{5}'", _
								Replace(m_PARAM.m_AppData.ServerUsername, "'", "''"), _
								szLTSDB, _
								szTicket, _
								szRevision, _
								szCompany, _
								szContact)

		ds = m_PARAM.m_AppData.m_LanletraLTS.GetSqlDs(szSQL, False)
		If (ds Is Nothing = False) Then ds.Dispose() : ds = Nothing

	End Sub
	''' <summary>
	''' Runs once per document, before its first page. It formats the whole ticket text according to
	''' the print flags and opens a reader over it, or clears both when ticket text is off so only
	''' headings and map print. Fonts are created only if missing and freed in ON_EndPrint. The page
	''' counter restarts so page numbers and font measuring begin again for each ticket.
	''' </summary>
	Private Sub ON_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)

		If (m_bPrintTicket = True) Then
            m_szPrintTicketText = m_PRINT_TicketData.GetFormattedTicket(m_PARAM.m_AppData, m_bPrintTicketDetails, m_bPrintMemberContacts, m_bPrintTicketDeliveries, m_bPrintInHouseComments)
			m_SR_TicketText = New StringReader(m_szPrintTicketText)
		Else
			m_szPrintTicketText = Nothing
			m_SR_TicketText = Nothing
        End If


		Dim nFontSize As Integer = 10

		If (m_FontHeader Is Nothing) Then m_FontHeader = New Font("Courier New", nFontSize, FontStyle.Bold, GraphicsUnit.Point)
		If (m_FontDetail Is Nothing) Then m_FontDetail = New Font("Courier New", nFontSize, FontStyle.Regular, GraphicsUnit.Point)

		m_nPrintPage = 0

	End Sub
	''' <summary>
	''' Frees the fonts after each document; ON_BeginPrint recreates them for the next ticket.
	''' </summary>
	Private Sub ON_EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)

		If (m_FontHeader Is Nothing = False) Then m_FontHeader.Dispose() : m_FontHeader = Nothing
		If (m_FontDetail Is Nothing = False) Then m_FontDetail.Dispose() : m_FontDetail = Nothing

	End Sub

	''' <summary>
	''' Draws one page: a two-line heading on every page, then as much ticket text as fits, then the
	''' map. Setting HasMorePages and leaving early makes the PrintDocument call again. Because the
	''' text reader keeps its position, the next call continues where this one stopped, and once the
	''' text is used up it goes straight to the map.
	''' </summary>
	Private Sub ON_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)

		Dim rPage As Rectangle = e.MarginBounds
		Dim PG As Graphics = e.Graphics
		Dim nX As Integer = rPage.Left
		Dim nY As Integer = rPage.Top
		Dim Brush As Brush = Brushes.Black
		Dim SZ As SizeF
		Dim TD As CTicketData = m_PRINT_TicketData
		Dim MD As CMapData = m_PRINT_MapData
		Dim szT As String
		Dim szTicketNumber As String
		Dim szTicketRevision As String

		'-- Get Font Heights --
		m_nPrintPage = m_nPrintPage + 1

		' Heights are measured once per document on the first page's graphics and reused; the
		' sample string only supplies a line height.
		If (m_nPrintPage = 1) Then
			SZ = PG.MeasureString("ABC", m_FontDetail)
			m_nFontDetailHeight = SZ.Height
			SZ = PG.MeasureString("ABC", m_FontHeader)
			m_nFontHeaderHeight = SZ.Height
		End If

        '-- Print Heading --
        szTicketNumber = TD.GetTicketNumber()
        szTicketRevision = TD.GetTicketRevision()

        szT = String.Format("Ticket {0}-{1}", szTicketNumber, szTicketRevision)
        PG.DrawString(szT, m_FontHeader, Brush, nX, nY)

		szT = String.Format("{0}/{1}", m_PARAM.m_AppData.m_szCenterName, m_PARAM.m_AppData.m_szServerName)
		SZ = PG.MeasureString(szT, m_FontHeader)
		' Right-aligned text is placed by measuring its width and subtracting that from the right
		' margin.
		PG.DrawString(szT, m_FontHeader, Brush, rPage.Right - SZ.Width, nY)

		nY = nY + m_nFontHeaderHeight

		szT = String.Format("{0} by {1}", Now.ToString("g"), m_PARAM.m_AppData.ServerUsername)
		PG.DrawString(szT, m_FontHeader, Brush, nX, nY)

		szT = String.Format("Page {0}", m_nPrintPage)
		SZ = PG.MeasureString(szT, m_FontHeader)
		PG.DrawString(szT, m_FontHeader, Brush, rPage.Right - SZ.Width, nY)

		nY = nY + m_nFontHeaderHeight
		PG.DrawLine(Pens.Black, rPage.Left, nY, rPage.Right, nY)

		If (m_SR_TicketText Is Nothing = False) Then

			szT = m_SR_TicketText.ReadLine()

			Do While (szT Is Nothing = False)

				PG.DrawString(szT, m_FontDetail, Brush, nX, nY)

				nY = nY + m_nFontDetailHeight

				' A page break happens only when the next line would reach the bottom margin and
				' text remains, so the final line is drawn even when it ends near the margin.
				If ((nY + m_nFontDetailHeight) >= rPage.Bottom AndAlso m_SR_TicketText.Peek <> -1) Then
					e.HasMorePages = True
					Exit Sub
				End If

				szT = m_SR_TicketText.ReadLine()

			Loop

		End If

		If (m_bPrintMap = True) AndAlso (MD IsNot Nothing) Then

			Dim nMapMax As Integer

			nY = nY + m_nFontHeaderHeight

            ' If text already filled more than a quarter of the page, the map moves to a fresh
            ' page: with margin Top 100 and Height 900, any nY past 325 breaks.
            If (nY > rPage.Top + rPage.Height / 4) Then
                e.HasMorePages = True
                Exit Sub
            End If

			' The map is square: the smaller of the width less 30 and the room left below less 30,
			' capped at 1024. With Left 100, Width 650, Bottom 1000 and nY 300, the size is
			' min(620, 670) = 620. That fits because 300 + 620 + 30 ≤ 1000, and the map is
			' centered at nX = 100 + 325 − 310 = 115.
			nMapMax = rPage.Width - 30
			Dim nMapHeight As Integer = rPage.Bottom - nY - 30

			Dim nMapSize As Integer = nMapMax

			If (nMapSize > nMapHeight) Then nMapSize = nMapHeight
			If (nMapSize > 1024) Then nMapSize = 1024

			' When the map still does not fit, the page ends and the next call tries again below
			' the heading of a fresh page, with no text left to draw first.
			If (rPage.Bottom < nY + nMapSize + 30) Then
				e.HasMorePages = True
				Exit Sub
			End If

            ' An invisible PictureBox is handed to QuickMapZoom and its Image is used afterwards;
            ' MD.theMapCoords is passed along and later read when drawing overlays.
            Dim PB As New PictureBox
            PB.Location = New Point(0, 0)
            PB.Visible = False
            PB.Name = "PrintMap"
            PB.Size = New Size(nMapSize, nMapSize)

            RaiseEvent StatusUpdate(String.Format("Getting Map for Ticket {0}-{1}", szTicketNumber, szTicketRevision))

            szT = m_PARAM.m_AppData.m_Lanletra.QuickMapZoom(TD.GetTicketState(), TD.GetTicketCounty(True), MD.theExtent.Center.Y, MD.theExtent.Center.X, MD.nAltitude.ToString, PB, MD.theMapCoords)

            ' A reply starting with "ERR" cancels the whole print job for this ticket and frees
            ' the picture box before leaving.
            If (szT.StartsWith("ERR") = True) Then

                MsgBox("Error Retrieving Map for Printing", MsgBoxStyle.Exclamation Or MsgBoxStyle.MsgBoxSetForeground, "Printing Error")
                e.Cancel = True
                e.HasMorePages = False
                If (PB.Image Is Nothing = False) Then PB.Image.Dispose() : PB.Image = Nothing
                PB.Dispose()
                Exit Sub

            End If

            ' Overlays are drawn into the map image itself before it is copied to the page, so
            ' they share the image's pixel coordinates.
            Dim M As Graphics = Graphics.FromImage(PB.Image)
            ON_PrintPage_RENDER_MAP(M)
            M.Dispose()

            '-- Center It --
            nY = nY + 15
            nX = rPage.Left + rPage.Width / 2 - nMapSize / 2

            PG.DrawImage(PB.Image, nX, nY, PB.Image.Width, PB.Image.Height)
            PG.DrawRectangle(Pens.Black, nX - 3, nY - 3, PB.Image.Width + 6, PB.Image.Height + 6)

            PB.Image.Dispose()
            PB.Image = Nothing

            PB.Dispose()
            PB = Nothing

        End If

		' Reaching this point means text and map are done, so the document ends here.
		e.HasMorePages = False

	End Sub
    ''' <summary>
    ''' Draws overlays onto the map image in the order grids, ticket shape, then highlighted street
    ''' segments on top. If any of the map coordinate values is 0, nothing is drawn. Each polygon
    ''' part is outlined with its pen and filled with its hatch, whose transparent background lets
    ''' the map show through.
    ''' </summary>
    Private Sub ON_PrintPage_RENDER_MAP(ByRef G As Graphics)

        Dim TD As CTicketData = m_PRINT_TicketData
        Dim MD As CMapData = m_PRINT_MapData

        If (MD.theMapCoords.Left = 0 Or MD.theMapCoords.Top = 0 Or MD.theMapCoords.Height = 0 Or MD.theMapCoords.Width = 0) Then Return

        Dim theSearchShape As MapPoly
        If Not (MD.theGrids Is Nothing) Then
            For Each theSearchShape In MD.theGrids

                Dim searchLine As MapPoints

                For Each searchLine In theSearchShape.Parts.Part

                    G.DrawPolygon(theSearchShape.Pen, searchLine.ToPixPointF(MD.theMapCoords))
                    If Not (theSearchShape.HatchBrush Is Nothing) Then
                        G.FillPolygon(theSearchShape.HatchBrush, searchLine.ToPixPointF(MD.theMapCoords))
                    End If

                Next

            Next
        End If


        If Not (MD.theShape Is Nothing) Then
            theSearchShape = m_PRINT_MapData.theShape

            Dim searchLine As MapPoints

            For Each searchLine In theSearchShape.Parts.Part

                Dim Points() As PointF = searchLine.ToPixPointF(MD.theMapCoords)
                G.DrawPolygon(theSearchShape.Pen, Points)
                G.FillPolygon(theSearchShape.HatchBrush, Points)
            Next
        End If

        If MD.theHighlight.Count > 0 Then
            ' Highlights use a red pen of width 4. The path is shared and not reset, so each
            ' DrawPath draws all segments added so far.
            Dim tp As New Pen(Color.Red, 4)
            Dim gp As New Drawing2D.GraphicsPath

            Dim tl As MapLine

            For Each tl In MD.theHighlight

                gp.AddLines(tl.ToMapPoints.ToPixPointF(MD.theMapCoords))
                G.DrawPath(tp, gp)

            Next

            tp.Dispose()
            gp.Dispose()

        End If

    End Sub

End Class
