' Hosts the main ticket search window. At load it runs an optional web login and a modal
' initialization dialog, builds the list view's columns from saved or default settings, and keeps
' buttons and labels in step through UpdateUI. A search collects criteria in a dialog, turns them
' into SQL, and runs it through a modal data-fetch dialog whose parameter object carries commands
' in and DataSets out. The result goes to a refresh dialog. Ticket details, printing and e-mail
' then act on the listed rows, whose Tag the code reads back as the source DataRow. One AppData
' instance carries the data source, server names, last error and column-order settings across the
' dialogs opened here.
Option Strict On
Option Explicit On 

Imports System.Drawing.Printing
Imports System.Text


Public Class Form1
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

    ''' <summary>
    ''' Passed to the dialogs opened here; after a dialog closes, this form reads values such as
    ''' m_szLastError, DataSource and m_bBilling_Logged back from this same instance.
    ''' </summary>
    Public m_AppData As New AppData
    ''' <summary>
    ''' Stays Nothing until the first search. It is then created once and reused, so later searches
    ''' reopen with the previous criteria. UpdateUI and the print header read it only once
    ''' m_DS_Tickets is set, which happens after it exists.
    ''' </summary>
    Public m_SearchCriteria As TicketSearchCriteria = Nothing
    ''' <summary>
    ''' Holds the last successful search result. Nothing means no search has run yet, which UpdateUI
    ''' uses to blank the ticket count.
    ''' </summary>
    Public m_DS_Tickets As DataSet = Nothing
    ''' <summary>
    ''' True until the first Activated event, so the window is maximized once rather than every time
    ''' it is activated.
    ''' </summary>
    Dim m_bInitialLoading As Boolean = True


    ''' <summary>
    ''' Sort state for ListViewTickets; ColumnClick changes its column and direction before asking
    ''' the list to sort.
    ''' </summary>
    Public m_lvcsTickets As New ListViewColumnSorter()
    Dim m_szTicketAutoselect As String = ""
    ''' <summary>
    ''' Kept for the form's lifetime and handed to the print selection dialog each time. The options
    ''' chosen there are what PRINT_TICKETS, PRINT_TICKET_LIST and PrintPage read afterwards.
    ''' </summary>
    Dim m_PrintSelection As New CPrintSelection()

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim szAppName As String = "TicketSearch"
        Dim szLogin As String

        Dim root As New Lanletra()
        ' LiveUpdate's reply decides whether a web login is needed. Any login reply other than
        ' "OK" is shown as the error text, and the process ends before the form appears.
        Dim rtn As String = root.LiveUpdate()

        If rtn = "WEB" Then
            szLogin = root.LoginFromWeb(szAppName)
            If szLogin <> "OK" Then
                MsgBox(szLogin, MsgBoxStyle.Critical)
                End
            End If
        End If

        ' Stored on m_AppData so the delivery helpers further down can reach it as
        ' m_AppData.m_Lanletra.
        m_AppData.m_Lanletra = root

        ' On failure the message shown comes from m_AppData.m_szLastError, and the app exits
        ' without showing the main window.
        If Not (InitialLoad(False)) Then
            MsgBox("Startup Error:" & ControlChars.NewLine & ControlChars.NewLine & m_AppData.m_szLastError, MsgBoxStyle.Exclamation, "Startup Error")
            Application.Exit()
            End
        End If

        ' Settings must be loaded before InitFormControls, which branches on HaveData to choose
        ' saved or default columns.
        m_AppData.m_SearchWindowColumnOrder.LoadSettings()
        Call InitFormControls()
        UpdateUI()

    End Sub

    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'called every time it is clicked in the taskbar
        If m_bInitialLoading Then
            m_bInitialLoading = False
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub

    ''' <summary>
    ''' Runs startup work inside a modal FormInit dialog and returns the dialog's m_bSuccess flag.
    ''' The flag is read before Dispose, and bDoParsley is passed through unchanged.
    ''' </summary>
    Private Function InitialLoad(ByVal bDoParsley As Boolean) As Boolean
        Dim dlg As New FormInit()
        dlg.m_AppData = m_AppData
        dlg.m_bDoParsley = bDoParsley
        dlg.ShowDialog(Me)
        InitialLoad = dlg.m_bSuccess
        dlg.Dispose()
        dlg = Nothing
    End Function

    Public Sub InitFormControls()
        ' The column catalog; both branches below walk it, so columns are always added in catalog
        ' order before any reordering.
        Dim ar As ArrayList = m_AppData.GET_TICKET_COLUMNS()

        m_AppData.m_szVersion = System.Reflection.Assembly.GetExecutingAssembly.GetName().Version.ToString()

        ' The title shows center, server, user, channel and the assembly version just stored in
        ' m_szVersion.
        Me.Text = String.Format("Ticket Search  --  Center: {0}   Server: {1}   User: {2}   Chan: {3}  [v{4}]", m_AppData.m_szCenterName, m_AppData.m_szServerName, m_AppData.ServerUsername, m_AppData.m_szUserChannel, m_AppData.m_szVersion)


        ' With saved settings, only the columns named in them are added, in catalog order. Their
        ' names are collected into a comma list that matches the added columns one for one, and
        ' ApplyListviewColumnOrder uses that list to move them into the saved display order.
        ' Example: catalog A,B,C with saved C and A adds A then C and builds "A,C".
        If m_AppData.m_SearchWindowColumnOrder.HaveData Then
            'order is known... add colums in correct order:

            Dim TCOL As CTicketColumn
            Dim COLUMN_NAME_CSV As New StringBuilder()

            For Each TCOL In ar
                If m_AppData.m_SearchWindowColumnOrder.HaveColumn(TCOL.ColumnName) Then
                    If (COLUMN_NAME_CSV.Length > 0) Then
                        COLUMN_NAME_CSV.Append(",")
                    End If
                    COLUMN_NAME_CSV.Append(TCOL.ColumnName)

                    ListViewTickets.Columns.Add(TCOL.ColumnLabel, 80, HorizontalAlignment.Left)
                End If
            Next

            m_AppData.m_SearchWindowColumnOrder.ApplyListviewColumnOrder(COLUMN_NAME_CSV.ToString, ListViewTickets)
        Else
            'use default data layout:

            Dim TCOL As CTicketColumn
            ' Without a saved order, only columns whose IsDefault returns True are shown, each 80
            ' pixels wide and left aligned.
            For Each TCOL In ar
                If TCOL.IsDefault() Then
                    ListViewTickets.Columns.Add(TCOL.ColumnLabel, 80, HorizontalAlignment.Left)
                End If
            Next

        End If

        ' When data source switching is not offered, its controls are hidden and the copy and
        ' e-mail buttons slide left. Copy takes the data source button's X on the print button's
        ' row, and e-mail sits 8 pixels to the right of copy.
        If m_AppData.m_bIsLongTermServer OrElse Not (m_AppData.DataSourceEnabled) Then
            btnDataSource.Enabled = False
            btnDataSource.Visible = False
            LabelDataSource.Visible = False
            Label_SEP_3.Visible = False

            Me.btnCopyToClipboard.Location = New System.Drawing.Point(btnDataSource.Location.X, btnPrint.Location.Y)
            Me.btnEmailTickets.Location = New System.Drawing.Point(btnCopyToClipboard.Location.X + btnCopyToClipboard.Width + 8, btnCopyToClipboard.Location.Y)
        End If

    End Sub

    ''' <summary>
    ''' Recomputes every enable, visibility and label state from the current list and AppData, so it
    ''' can be called after any change to the list, the selection or the data source.
    ''' </summary>
    Sub UpdateUI()

        If m_DS_Tickets Is Nothing Then
            Label_TicketCount.Text = ""
            btnCopyToClipboard.Enabled = False
        Else
            Dim nTicketCount As Integer
            nTicketCount = ListViewTickets.Items.Count
            ' Counts list items, not DataSet rows. 0 gives "No Tickets Found", 1 gives "1 Ticket
            ' Found", and 1234 gives "1,234 Tickets Found".
            Label_TicketCount.Text = String.Format("{0} Ticket{1} Found", CType(IIf((nTicketCount = 0), "No", Format(nTicketCount, "#,###")), String), CType(IIf((nTicketCount <> 1), "s", ""), String))

            ' A count at or above the search's row limit means the query may have been cut off, so
            ' the label turns yellow with a border. m_SearchCriteria is always set whenever
            ' m_DS_Tickets is.
            If nTicketCount >= m_SearchCriteria.m_nMaxRows Then
                Label_TicketCount.BackColor = Color.Yellow
                Label_TicketCount.BorderStyle = BorderStyle.FixedSingle
            Else
                Label_TicketCount.BackColor = Color.White
                Label_TicketCount.BorderStyle = BorderStyle.None
            End If

            btnCopyToClipboard.Enabled = nTicketCount > 0
        End If

        ' Details needs exactly one selected row, while printing needs at least one listed row.
        If ListViewTickets.SelectedItems.Count = 1 Then
            btnTicketDetails.Enabled = True
        Else
            btnTicketDetails.Enabled = False
        End If

        If ListViewTickets.Items.Count > 0 Then
            btnPrint.Enabled = True
        Else
            btnPrint.Enabled = False
        End If


        ' The label shows where the next search will run; with switching disabled it keeps
        ' whatever text it had.
        If m_AppData.DataSourceEnabled Then
            Select Case m_AppData.DataSource
                Case AppData.SearchDataSource.MainServer
                    LabelDataSource.Text = String.Format("{0}/{1}", m_AppData.m_szCenterName, m_AppData.m_szServerName)
                Case AppData.SearchDataSource.ArchiveFile
                    LabelDataSource.Text = "ARCHIVE FILE"
                Case AppData.SearchDataSource.LongTermServer
                    LabelDataSource.Text = "Long-Term Storage"
            End Select
        End If

        Dim bHave_BillingLogin As Boolean
        bHave_BillingLogin = False
        ' The e-mail button is shown only for USAS on long-term storage, and enabled only when
        ' the list has rows.
        If (m_AppData.DataSource = AppData.SearchDataSource.LongTermServer) Then
            If m_AppData.m_szCenterName = "USAS" Then
                bHave_BillingLogin = True
            End If
        End If

        If bHave_BillingLogin Then
            btnEmailTickets.Enabled = (ListViewTickets.Items.Count > 0)
            btnEmailTickets.Visible = True
        Else
            btnEmailTickets.Enabled = False
            btnEmailTickets.Visible = False
        End If



    End Sub

    ''' <summary>
    ''' Reads the on-screen column order through Win32API and saves it with the column count, so
    ''' drag-reordering carries into the next search and session. VB's Dim bound gives Count+1
    ''' elements, and SetColumnOrder is told the real count.
    ''' </summary>
    Private Sub HELPER_SaveListViewTicketsColumnOrder()
        Dim order(ListViewTickets.Columns.Count) As Integer
        Win32API.ListView_GetColumnOrderArray(ListViewTickets, order)

        m_AppData.m_SearchWindowColumnOrder.SetColumnOrder(ListViewTickets.Columns.Count, order)
        m_AppData.m_SearchWindowColumnOrder.SaveSettings()
    End Sub

    ''' <summary>
    ''' The column order is saved before End terminates the process.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Call HELPER_SaveListViewTicketsColumnOrder()

        End
    End Sub

    Private Sub btnNewSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSearch.Click

        ' On the first search the criteria take the full catalog. If saved settings exist, they
        ' are then cut back to the saved columns in catalog order, matching what InitFormControls
        ' added. On later searches the current display order is saved first, so the settings
        ' reflect any dragging.
        If m_SearchCriteria Is Nothing Then
            m_SearchCriteria = New TicketSearchCriteria(m_AppData.GET_TICKET_COLUMNS())

            If m_AppData.m_SearchWindowColumnOrder.HaveData Then
                m_SearchCriteria.m_COLUMNS.Clear()

                Dim ctcol As CTicketColumn
                For Each ctcol In m_AppData.GET_TICKET_COLUMNS()
                    If m_AppData.m_SearchWindowColumnOrder.HaveColumn(ctcol.ColumnName()) Then
                        m_SearchCriteria.m_COLUMNS.Add(CType(ctcol, Object))
                    End If
                Next

            End If
        Else
            HELPER_SaveListViewTicketsColumnOrder()
        End If

        ' The billing flag is cleared before the dialog, so the log statement below is added only
        ' if the flag is True again after this dialog.
        If (m_AppData.m_szCenterName = "USAS") AndAlso (m_AppData.DataSource = AppData.SearchDataSource.LongTermServer) Then
            m_AppData.m_bBilling_Logged = False
        End If

        Dim dlgSearch As New FormSearch()
        Dim dlgGetData As FormGetData

        Me.Cursor = Cursors.WaitCursor
        dlgSearch.m_Form1 = Me
        dlgSearch.m_AppData = m_AppData
        dlgSearch.m_SearchCriteria = m_SearchCriteria
        ' The cursor is restored after Dispose whether or not the user cancelled; a Cancel leaves
        ' the list and description untouched.
        Dim dlgResult As DialogResult = dlgSearch.ShowDialog(Me)
        dlgSearch.Dispose()
        Me.Cursor = Cursors.Default

        If dlgResult = DialogResult.Cancel Then Return

        Dim szSQL As String

        ' SQL is built from the criteria only after the dialog was accepted.
        szSQL = m_SearchCriteria.GetSQL(m_AppData)

        Label_SearchDescription.Text = ""

        ' The search's DataSet is later read from index 0 of the results list. The search must
        ' therefore be the first command, and the optional log statement is appended after it.
        Dim GetDataParam As New FormGetDataThreadParam()
        GetDataParam.m_AppData = m_AppData
        GetDataParam.m_bAsBulk = True
        GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)

        ' The billing log is sent after the search in the same run, only for USAS on long-term
        ' storage and only when m_bBilling_Logged is True after the search dialog.
        If (m_AppData.m_szCenterName = "USAS") AndAlso (m_AppData.DataSource = AppData.SearchDataSource.LongTermServer) Then
            If m_AppData.m_bBilling_Logged Then

                ' Values are embedded as SQL string literals with single quotes doubled, so O'Neil
                ' becomes O''Neil. The database name instead has brackets and dots stripped.
                GetDataParam.m_SQLDS_COMMANDS.Add(String.Format("EXEC TicketSearch_LogTicketSearch '{0}','{1}','{2}','{3}','{4}','{5}'", _
                                                                m_AppData.ServerUsername.Replace("'", "''"), _
                                                                m_SearchCriteria.m_szDatabase.Replace("[", "").Replace("]", "").Replace(".", ""), _
                                                                m_AppData.m_szBilling_CompanyName.Replace("'", "''"), _
                                                                m_AppData.m_szBilling_ContactName.Replace("'", "''"), _
                                                                m_SearchCriteria.Describe(m_AppData.m_szCenterName).Replace("'", "''"), _
                                                                szSQL.Replace("'", "''")))

            End If
        End If

        dlgGetData = New FormGetData()
        dlgGetData.m_PARAM = GetDataParam
        dlgGetData.m_szOperationText = "Searching Tickets"
        dlgGetData.ShowDialog(Me)

        ' On failure the description still shows what was searched, and the earlier list is left
        ' as it was.
        If Not (dlgGetData.m_bSuccess) Then
            MsgBox(String.Format("Ticket Lookup Error:{0}{0}{1}", ControlChars.NewLine, m_AppData.m_szLastError), MsgBoxStyle.Exclamation)
            Label_SearchDescription.Text = m_SearchCriteria.Describe(m_AppData.m_szCenterName)

        ElseIf (m_SearchCriteria.m_bCountRecordsOnly) Then
            Dim DS As DataSet
            Dim nCount As Integer
            Dim szMessage As String
            DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(0), DataSet)
            If (m_AppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
                nCount = DS.Tables(0).Rows.Count
            Else
                nCount = CType(DS.Tables(0).Rows(0)(0), Integer)
            End If
            szMessage = String.Format("There are {0} matching Ticket{1}", nCount, IIf(nCount = 1, "", "s"))
            MsgBox(szMessage, MsgBoxStyle.Information, "Ticket Search Count")
        Else
            'succeeded.
            m_DS_Tickets = CType(GetDataParam.m_SQLDS_COMMANDS_RESULTS(0), DataSet)
            ' m_DS_Tickets must be set before REFRESH_TICKETS, which returns at once if it is
            ' Nothing.
            REFRESH_TICKETS()
            Label_SearchDescription.Text = m_SearchCriteria.Describe(m_AppData.m_szCenterName)
            ' Reaching m_nMaxRows rows means the result may be truncated, the same test that turns
            ' the count label yellow in UpdateUI.
            If m_DS_Tickets.Tables(0).Rows.Count >= m_SearchCriteria.m_nMaxRows Then
                Dim szMessage As String
                szMessage = String.Format("There may be more matching tickets than{0}" & _
                                          "what is currently displayed.  Try adding more{0}" & _
                                          "search criteria to limit your search further.", ControlChars.NewLine)
                MsgBox(szMessage, MsgBoxStyle.Information, "Search Limit Reached")
            End If
            ListViewTickets.Invalidate()
        End If

        ' After a count-only search the search dialog reopens at once through a recursive call, so
        ' the user can refine the criteria. Each count adds one call level until a normal search
        ' or Cancel.
        If (m_SearchCriteria.m_bCountRecordsOnly) Then
            btnNewSearch_Click(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' The refresh dialog receives this form and works from its fields. Afterwards the columns are
    ''' put into the criteria's column order and auto-sized, and UpdateUI refreshes counts and
    ''' buttons.
    ''' </summary>
    Private Sub REFRESH_TICKETS()

        If m_DS_Tickets Is Nothing Then Return

        Dim dlg As FormRefreshTickets

        Me.Cursor = Cursors.WaitCursor
        dlg = New FormRefreshTickets()
        dlg.m_Form1 = Me
        dlg.ShowDialog(Me)
        dlg.Dispose()

        Dim szColumnOrder As New StringBuilder()
        Dim nCol As Integer

        ' Builds a comma list of the criteria's column names in order, e.g. "A,B,C", for
        ' ApplyListviewColumnOrder.
        For nCol = 0 To m_SearchCriteria.m_COLUMNS.Count - 1
            If nCol > 0 Then szColumnOrder.Append(",")
            szColumnOrder.Append(DirectCast(m_SearchCriteria.m_COLUMNS(nCol), CTicketColumn).ColumnName)
        Next
        m_AppData.m_SearchWindowColumnOrder.ApplyListviewColumnOrder(szColumnOrder.ToString(), ListViewTickets)


        Dim hdr As ColumnHeader
        For Each hdr In ListViewTickets.Columns
            ' -2 is the list view's auto-size value, sizing each column to its header text; the
            ' last column fills the remaining width.
            hdr.Width = -2
        Next


        ListViewTickets.Invalidate()
        Me.Cursor = Cursors.Default
        UpdateUI()

    End Sub

    ''' <summary>
    ''' Writes text to a file, either appending or overwriting, with an optional trailing newline.
    ''' Any exception is swallowed and reported as False, and szText is ByRef but only read.
    ''' </summary>
    Public Shared Function WriteFile(ByVal szFilename As String, ByVal bAppend As Boolean, ByVal bAddCrLf As Boolean, ByRef szText As String) As Boolean
        Dim TR As IO.StreamWriter
        Try
            TR = New IO.StreamWriter(szFilename, bAppend)
            If bAddCrLf Then
                TR.WriteLine(szText)
            Else
                TR.Write(szText)
            End If
            TR.Close()

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Sub ListViewTickets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewTickets.SelectedIndexChanged
        UpdateUI()
    End Sub

    Private Sub ListViewTickets_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListViewTickets.ColumnClick

        ' Clicking the already sorted column flips its direction; clicking a new column sorts it
        ' ascending. Comparison is always case-insensitive text, so "10" sorts before "9".
        If e.Column = m_lvcsTickets.SortColumn Then
            If m_lvcsTickets.Order = System.Windows.Forms.SortOrder.Ascending Then
                m_lvcsTickets.Order = System.Windows.Forms.SortOrder.Descending
            Else
                m_lvcsTickets.Order = System.Windows.Forms.SortOrder.Ascending
            End If
        Else
            m_lvcsTickets.SortColumn = e.Column
            m_lvcsTickets.Order = System.Windows.Forms.SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        m_lvcsTickets.CompareMethod = ListViewColumnSorter.ListViewColumnSorterCompareType.CaseInsensitiveStringCompare
        ListViewTickets.Sort()

    End Sub

    Private Sub btnTicketDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTicketDetails.Click

        Dim lvi As ListViewItem
        Dim DR As DataRow

        If ListViewTickets.SelectedItems.Count <> 1 Then
            MsgBox("Please select a ticket.", MsgBoxStyle.Information)
        Else

            lvi = ListViewTickets.SelectedItems(0)
            ' The selected item's Tag is cast back to a DataRow, whose ticket and revision keys
            ' drive the detail queries.
            DR = DirectCast(lvi.Tag, DataRow)

            Me.Cursor = Cursors.WaitCursor
            Dim TData As CTicketData
            TData = LOAD_TICKET_DATA(DR)
            If TData Is Nothing Then Return

            Dim dlg As FormTicketDisplay

            dlg = New FormTicketDisplay()
            dlg.m_AppData = m_AppData
            dlg.m_TicketData = TData
            ' Long-term storage passes the same "[db].." prefix the load queries used.
            If (m_AppData.DataSource = AppData.SearchDataSource.LongTermServer) Then dlg.m_szLTSDB = String.Format("[{0}]..", m_SearchCriteria.m_szDatabase)
            dlg.ShowDialog(Me)
            Me.Cursor = Cursors.Default

        End If

    End Sub


#Region "LOAD TICKET HELPERS"
    ''' <summary>
    ''' Fetches all of a ticket's related data in one round trip: eleven SELECT statements joined
    ''' into one batch, each yielding one table of a single DataSet. A section that does not apply
    ''' gets "SELECT 1;" instead, so the tables keep fixed positions 0 to 10, which the mapping at
    ''' the end depends on.
    ''' </summary>
    Private Function LOAD_TICKET_DATA_LANLETRA(ByRef DR As DataRow) As CTicketData

        ' Ticket and revision are cast straight to String and quote-doubled for embedding.
        ' original_ticket may be DBNull, in which case it stays empty.
        Dim ticket As String = CType(DR("ticket"), String).Replace("'", "''")
        Dim revision As String = CType(DR("revision"), String).Replace("'", "''")
        Dim original_ticket As String = ""
        If Not (IsDBNull(DR("original_ticket"))) Then
            original_ticket = CType(DR("original_ticket"), String).Trim().Replace("'", "''")
        End If

        Dim SB As New System.Text.StringBuilder(4096)
        Dim TData As CTicketData

        Dim szSearchDB As String = ""
        ' For long-term storage every table name is prefixed with the chosen database: database
        ' Arch1 gives "[Arch1]..[Tickets]". Otherwise the prefix is empty and names resolve in the
        ' connection's default database.
        If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then szSearchDB = String.Format("[{0}]..", m_SearchCriteria.m_szDatabase)

        Dim szSQL As String
        Dim dlgGetData As FormGetData
        Dim GetDataParam As New FormGetDataThreadParam()
        GetDataParam.m_AppData = m_AppData

        'ticket:
        szSQL = String.Format("SELECT * FROM {0}[Tickets] WITH (INDEX([ticket])) WHERE [ticket] = '{1}' AND [revision] = '{2}';", szSearchDB, ticket, revision)
        SB.Append(szSQL)

        ' heart:
        szSQL = String.Format("SELECT TM.*, M.[code], M.[name], M.[description] FROM {0}[Ticket_Members] TM, {0}[Members] M WHERE [ticket] = '{1}' AND [revision] = '{2}' AND TM.[member_id] = M.[member_id] ORDER BY M.[code];", szSearchDB, ticket, revision)
        SB.Append(szSQL)

        ' deliveries:
        szSQL = String.Format("SELECT TD.*, M.[code], M.[name] FROM {0}[Ticket_Deliveries] TD, {0}[Members] M WHERE [ticket] = '{1}' AND [revision] = '{2}' AND TD.[member_id] = M.[member_id] ORDER BY M.[code];", szSearchDB, ticket, revision)
        SB.Append(szSQL)

        ' polygons:
        szSQL = String.Format("SELECT * FROM {0}[Ticket_Polygons] WHERE [ticket] = '{1}' AND [revision] = '{2}' ORDER BY [name];", szSearchDB, ticket, revision)
        SB.Append(szSQL)

        'updates
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Updates", szSearchDB) Then
            ' Updates are matched on old_ticket against the trimmed original_ticket, not on ticket
            ' and revision.
            szSQL = String.Format("SELECT * FROM {0}[Ticket_Updates] WHERE [old_ticket] = '{1}' ORDER BY [updated];", szSearchDB, original_ticket)
            SB.Append(szSQL)
        Else
            SB.Append("SELECT 1;")
        End If

        'shape_vertices
        'sort by sequence
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Shape_Vertices", szSearchDB) Then
            szSQL = String.Format("SELECT * FROM {0}[Ticket_Shape_Vertices] WHERE [ticket] = '{1}' AND [revision] = '{2}' ORDER BY [ticket], [revision], [sequence];", szSearchDB, ticket, revision)
            SB.Append(szSQL)
        Else
            SB.Append("SELECT 1;")
        End If

        'verifies
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Verifies", szSearchDB) Then
            ' Verifies take every revision of the ticket, ordered by revision and then
            ' verification time.
            szSQL = String.Format("SELECT * FROM {0}[Ticket_Verifies] WHERE [ticket] = '{1}' ORDER BY [revision], [verified];", szSearchDB, ticket)
            SB.Append(szSQL)
        Else
            SB.Append("SELECT 1;")
        End If

        'appointments
        ' appointments:
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Appointments", szSearchDB) Then
            szSQL = String.Format("SELECT TA.*, M.[code], M.[name] FROM {0}[Ticket_Appointments] TA, {0}[Members] M WHERE [ticket] = '{1}' AND [revision] = '{2}' AND TA.[member_id] = M.[member_id] ORDER BY M.[code], TA.[appointment_date];", szSearchDB, ticket, revision)
            SB.Append(szSQL)
        Else
            SB.Append("SELECT 1;")
        End If

        'responses
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Responses", szSearchDB) And (Not (m_AppData.m_szCenterName = "JULIE")) Then
            ' Responses are skipped for one center name even when the table exists. The same
            ' condition is repeated when the tables are mapped below, and the two must stay
            ' identical for indexes to line up.
            szSQL = String.Format("SELECT TR.*, M.[code], M.[name] FROM {0}[Ticket_Responses] TR, {0}[Members] M WHERE [ticket] = '{1}' AND TR.[member_id] = M.[member_id] ORDER BY M.[code], TR.[revision], TR.[responded];", szSearchDB, ticket)
            SB.Append(szSQL)
        Else
            SB.Append("SELECT 1;")
        End If

        'utah: responders
        If m_AppData.m_szCenterName = "UTAH" Then
            ' Built in four appends; each continuation starts with a space so the pieces form one
            ' statement, closed by the semicolon that separates it from the next. The left outer
            ' join keeps members that have no matching contact, with a null phone.
            SB.Append("SELECT M.[code], M.[name], M.[description], MC.[phone]")
            SB.AppendFormat(" FROM {0}[Members] M LEFT OUTER JOIN {0}[Member_Contacts] MC ON M.[member_id] = MC.[member_id] AND MC.[contact_type]='RCVR'", szSearchDB)
            SB.AppendFormat(" WHERE M.[member_id] IN (SELECT [member_id] FROM {0}[Ticket_Members] WHERE [ticket]='{1}' and [revision]='{2}' AND [show]=1)", szSearchDB, ticket, revision)
            SB.Append(" ORDER BY M.[code];")
        Else
            SB.Append("SELECT 1;")
        End If

        'OUPS: Place(s) --
        If (m_AppData.m_szCenterName = "OUPS") And m_AppData.HAVE_TICKET_TABLE("Ticket_Places", "") Then
            SB.AppendFormat("SELECT * FROM {0}[Ticket_Places] WHERE [ticket]='{1}' and [revision]='{2}';", szSearchDB, ticket, revision)
        Else
            SB.Append("SELECT 1;")
        End If

        ' The whole batch is a single command, so result index 0 holds all eleven tables.
        GetDataParam.m_SQLDS_COMMANDS.Add(SB.ToString())

        dlgGetData = New FormGetData()
        dlgGetData.m_PARAM = GetDataParam
        dlgGetData.m_szOperationText = "Retrieving Ticket"
        dlgGetData.ShowDialog(Me)

        ' On failure the error text from m_AppData is shown and Nothing is returned, which callers
        ' must check.
        If Not (dlgGetData.m_bSuccess) Then
            MsgBox(String.Format("Error Getting Ticket:{0}{0}{1}", ControlChars.NewLine, m_AppData.m_szLastError), MsgBoxStyle.Exclamation)
            dlgGetData.Dispose()
            Return Nothing
        End If

        dlgGetData.Dispose()

        ' Tables 0 to 3 always hold real data. Each optional field is assigned only under the same
        ' condition used to build its statement; otherwise its "SELECT 1" table is ignored and the
        ' field is not assigned.
        TData = New CTicketData()
        TData.m_DS = CType(GetDataParam.m_SQLDS_COMMANDS_RESULTS(0), DataSet)
        TData.m_DT_Ticket = TData.m_DS.Tables(0)
        TData.m_DT_Ticket_Members = TData.m_DS.Tables(1)
        TData.m_DT_Ticket_Deliveries = TData.m_DS.Tables(2)
        TData.m_DT_Ticket_Polygons = TData.m_DS.Tables(3)

        'updates:
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Updates", szSearchDB) Then TData.m_DT_Ticket_Updates = TData.m_DS.Tables(4)

        'shape_vertices:
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Shape_Vertices", szSearchDB) Then TData.m_DT_Ticket_Shape_Vertices = TData.m_DS.Tables(5)

        'verifies:
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Verifies", szSearchDB) Then TData.m_DT_Ticket_Verifies = TData.m_DS.Tables(6)

        'appointments
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Appointments", szSearchDB) Then TData.m_DT_Ticket_Appointments = TData.m_DS.Tables(7)

        If m_AppData.HAVE_TICKET_TABLE("Ticket_Responses", szSearchDB) And (Not (m_AppData.m_szCenterName = "JULIE")) Then TData.m_DT_Ticket_Responses = TData.m_DS.Tables(8)

        If m_AppData.m_szCenterName = "UTAH" Then TData.m_DT_Member_Contacts = TData.m_DS.Tables(9)

        If m_AppData.m_szCenterName = "OUPS" And m_AppData.HAVE_TICKET_TABLE("Ticket_Places", "") Then TData.m_DT_Ticket_Places = TData.m_DS.Tables(10)

        Return TData

    End Function

    ''' <summary>
    ''' Issues the same eleven queries as the server loader, but as separate commands, so each
    ''' yields its own DataSet and its rows are in that DataSet's Tables(0) at result index 0 to 10.
    ''' Table names carry no database prefix.
    ''' </summary>
    Private Function LOAD_TICKET_DATA_ARCHIVE(ByRef DR As DataRow) As CTicketData

        Dim ticket As String = CType(DR("ticket"), String).Replace("'", "''")
        Dim revision As String = CType(DR("revision"), String).Replace("'", "''")
        Dim original_ticket As String = ""
        If Not (IsDBNull(DR("original_ticket"))) Then
            original_ticket = CType(DR("original_ticket"), String).Trim().Replace("'", "''")
        End If

        Dim DS As DataSet = Nothing
        Dim TData As CTicketData

        Dim szSQL As String
        Dim dlgGetData As FormGetData
        Dim GetDataParam As New FormGetDataThreadParam()
        GetDataParam.m_AppData = m_AppData

        'ticket:
        szSQL = String.Format("SELECT * FROM [Tickets] WHERE [ticket] = '{0}' AND [revision] = '{1}';", ticket, revision)
        GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)

        ' heart:
        szSQL = String.Format("SELECT TM.*, M.[code], M.[name], M.[description] FROM [Ticket_Members] TM, [Members] M WHERE [ticket] = '{0}' AND [revision] = '{1}' AND TM.[member_id] = M.[member_id] ORDER BY M.[code];", ticket, revision)
        GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)

        ' deliveries:
        szSQL = String.Format("SELECT TD.*, M.[code], M.[name] FROM [Ticket_Deliveries] TD, [Members] M WHERE [ticket] = '{0}' AND [revision] = '{1}' AND TD.[member_id] = M.[member_id] ORDER BY M.[code];", ticket, revision)
        GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)

        ' polygons:
        szSQL = String.Format("SELECT * FROM [Ticket_Polygons] WHERE [ticket] = '{0}' AND [revision] = '{1}' ORDER BY [name];", ticket, revision)
        GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)

        'updates
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Updates", "") Then
            szSQL = String.Format("SELECT * FROM [Ticket_Updates] WHERE [old_ticket] = '{0}' ORDER BY [updated];", original_ticket)
            GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)
        Else
            GetDataParam.m_SQLDS_COMMANDS.Add("SELECT 1;")
        End If

        'shape_vertices
        'sort by sequence
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Shape_Vertices", "") Then
            szSQL = String.Format("SELECT * FROM [Ticket_Shape_Vertices] WHERE [ticket] = '{0}' AND [revision] = '{1}' ORDER BY [ticket], [revision], [sequence];", ticket, revision)
            GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)
        Else
            GetDataParam.m_SQLDS_COMMANDS.Add("SELECT 1;")
        End If

        'verifies
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Verifies", "") Then
            szSQL = String.Format("SELECT * FROM [Ticket_Verifies] WHERE [ticket] = '{0}' ORDER BY [revision], [verified];", ticket)
            GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)
        Else
            GetDataParam.m_SQLDS_COMMANDS.Add("SELECT 1;")
        End If

        'appointments
        ' appointments:
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Appointments", "") Then
            szSQL = String.Format("SELECT TA.*, M.[code], M.[name] FROM [Ticket_Appointments] TA, [Members] M WHERE [ticket] = '{0}' AND [revision] = '{1}' AND TA.[member_id] = M.[member_id] ORDER BY M.[code], TA.[appointment_date];", ticket, revision)
            GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)
        Else
            GetDataParam.m_SQLDS_COMMANDS.Add("SELECT 1;")
        End If

        'responses
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Responses", "") And (Not (m_AppData.m_szCenterName = "JULIE")) Then
            szSQL = String.Format("SELECT TR.*, M.[code], M.[name] FROM [Ticket_Responses] TR, [Members] M WHERE [ticket] = '{0}' AND TR.[member_id] = M.[member_id] ORDER BY M.[code], TR.[revision], TR.[responded];", ticket)
            GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)
        Else
            GetDataParam.m_SQLDS_COMMANDS.Add("SELECT 1;")
        End If

        'utah: responders
        If m_AppData.m_szCenterName = "UTAH" And m_AppData.HAVE_TICKET_TABLE("Member_Contacts", "") Then
            Dim SB As New System.Text.StringBuilder(2048)
            SB.Append("SELECT M.[code], M.[name], M.[description], MC.[phone]")
            SB.Append(" FROM [Members] M LEFT OUTER JOIN [Member_Contacts] MC ON M.[member_id] = MC.[member_id] AND MC.[contact_type]='RCVR'")
            SB.AppendFormat(" WHERE M.[member_id] IN (SELECT [member_id] FROM [Ticket_Members] WHERE [ticket]='{0}' and [revision]='{1}' AND [show]=1)", ticket, revision)
            SB.Append(" ORDER BY M.[code];")
            GetDataParam.m_SQLDS_COMMANDS.Add(SB.ToString())
        Else
            GetDataParam.m_SQLDS_COMMANDS.Add("SELECT 1;")
        End If

        'OUPS: Place(s) --
        If m_AppData.m_szCenterName = "OUPS" And m_AppData.HAVE_TICKET_TABLE("Ticket_Places", "") Then
            szSQL = String.Format("SELECT * FROM [Ticket_Places] WHERE [ticket]='{0}' and [revision]='{1}'", ticket, revision)
            GetDataParam.m_SQLDS_COMMANDS.Add(szSQL)
        Else
            GetDataParam.m_SQLDS_COMMANDS.Add("SELECT 1;")
        End If

        dlgGetData = New FormGetData()
        dlgGetData.m_PARAM = GetDataParam
        dlgGetData.m_szOperationText = "Retrieving Ticket"
        dlgGetData.ShowDialog(Me)

        If Not (dlgGetData.m_bSuccess) Then
            MsgBox(String.Format("Error Getting Ticket:{0}{0}{1}", ControlChars.NewLine, m_AppData.m_szLastError), MsgBoxStyle.Exclamation)
            dlgGetData.Dispose()
            Return Nothing
        End If

        dlgGetData.Dispose()

        TData = New CTicketData()
        ' The tables come from separate DataSets, so no single DataSet is kept in m_DS.
        TData.m_DS = Nothing
        DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(0), DataSet)
        TData.m_DT_Ticket = DS.Tables(0)
        DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(1), DataSet)
        TData.m_DT_Ticket_Members = DS.Tables(0)
        DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(2), DataSet)
        TData.m_DT_Ticket_Deliveries = DS.Tables(0)
        DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(3), DataSet)
        TData.m_DT_Ticket_Polygons = DS.Tables(0)

        'updates:
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Updates", "") Then
            DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(4), DataSet)
            TData.m_DT_Ticket_Updates = DS.Tables(0)
        End If

        'shape_vertices:
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Shape_Vertices", "") Then
            DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(5), DataSet)
            TData.m_DT_Ticket_Shape_Vertices = DS.Tables(0)
        End If

        'verifies:
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Verifies", "") Then
            DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(6), DataSet)
            TData.m_DT_Ticket_Verifies = DS.Tables(0)
        End If

        'appointments
        If m_AppData.HAVE_TICKET_TABLE("Ticket_Appointments", "") Then
            DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(7), DataSet)
            TData.m_DT_Ticket_Appointments = DS.Tables(0)
        End If

        If m_AppData.HAVE_TICKET_TABLE("Ticket_Responses", "") And (Not (m_AppData.m_szCenterName = "JULIE")) Then
            DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(8), DataSet)
            TData.m_DT_Ticket_Responses = DS.Tables(0)
        End If

        'utah contacts:
        If m_AppData.m_szCenterName = "UTAH" And m_AppData.HAVE_TICKET_TABLE("Member_Contacts", "") Then
            DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(9), DataSet)
            TData.m_DT_Member_Contacts = DS.Tables(0)
        End If

        'OUPS: Place(s)
        If m_AppData.m_szCenterName = "OUPS" And m_AppData.HAVE_TICKET_TABLE("Ticket_Places", "") Then
            DS = DirectCast(GetDataParam.m_SQLDS_COMMANDS_RESULTS(10), DataSet)
            TData.m_DT_Ticket_Places = DS.Tables(0)
        End If

        Return TData

    End Function
    ''' <summary>
    ''' Both server sources share the batched loader, and long-term storage adds its database prefix
    ''' inside it; the archive file uses per-statement commands. Any other source value falls out of
    ''' the Select and returns Nothing.
    ''' </summary>
    Private Function LOAD_TICKET_DATA(ByRef DR As DataRow) As CTicketData

        Select Case m_AppData.DataSource
            Case AppData.SearchDataSource.MainServer
                Return LOAD_TICKET_DATA_LANLETRA(DR)

            Case AppData.SearchDataSource.LongTermServer
                Return LOAD_TICKET_DATA_LANLETRA(DR)

            Case AppData.SearchDataSource.ArchiveFile
                Return LOAD_TICKET_DATA_ARCHIVE(DR)

        End Select

    End Function

#End Region
    Private Sub ListViewTickets_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewTickets.DoubleClick
        ' Double-click acts like the details button only when exactly one row is selected.
        If ListViewTickets.SelectedItems.Count = 1 Then
            btnTicketDetails_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        ' Checks for an installed printer first. The selection dialog then fills the shared
        ' m_PrintSelection, which decides between a one-line-per-ticket list and full ticket
        ' printing.
        If PrinterSettings.InstalledPrinters.Count = 0 Then
            MsgBox("No installed printers found.  You must install a printer" & _
                   " before you can print.", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim dlg As FormPrintTicketSelection

        Me.Cursor = Cursors.WaitCursor
        dlg = New FormPrintTicketSelection()
        dlg.m_AppData = m_AppData
        dlg.m_nSelectionCount = ListViewTickets.SelectedItems.Count
        dlg.m_PrintSelection = m_PrintSelection

        ' On Cancel the cursor is reset and nothing prints.
        If dlg.ShowDialog(Me) = DialogResult.Cancel Then
            Me.Cursor = Cursors.Default
            dlg.Dispose()
        Else
            dlg.Dispose()

            If (m_PrintSelection.m_bPrintTicketList) Then
                PRINT_TICKET_LIST()
            Else
                PRINT_TICKETS()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Collects the DataRows stored in item Tags, for the selected or all listed tickets in their
    ''' current list order, and hands them with the chosen section flags to FormTicketPrinter. The
    ''' print dialog edits the parameter's m_PrintDocument, so the printer is chosen before the
    ''' printing dialog runs. Cancelling disposes both dialogs without printing.
    ''' </summary>
    Private Sub PRINT_TICKETS()

        Dim TicketDR_ArrayList As New ArrayList(ListViewTickets.SelectedItems.Count + 1)

        Dim lvi As ListViewItem
        If (m_PrintSelection.m_bPrintSelectionOnly) Then
            For Each lvi In ListViewTickets.SelectedItems
                TicketDR_ArrayList.Add(lvi.Tag)
            Next
        Else
            For Each lvi In ListViewTickets.Items
                TicketDR_ArrayList.Add(lvi.Tag)
            Next
        End If

        Dim dlgGetData As FormTicketPrinter
        Dim GetDataParam As New FormTicketPrinterThreadParam()
        GetDataParam.m_AppData = m_AppData
        GetDataParam.m_TicketsDR = TicketDR_ArrayList
        GetDataParam.m_bPrintDetails = m_PrintSelection.m_bIncludeDetails
        GetDataParam.m_bPrintDeliveries = m_PrintSelection.m_bIncludeMemberDeliveries
        GetDataParam.m_bPrintMemberContacts = m_PrintSelection.m_bIncludeMemberContacts
        GetDataParam.m_bPrintInHouseComments = m_PrintSelection.m_bIncludeInHouseComments
        GetDataParam.m_bPrintMap = m_PrintSelection.m_bIncludeMap
        ' Long-term storage passes the "[db].." prefix, as the details dialog does.
        If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then GetDataParam.m_szLTSDB = String.Format("[{0}]..", m_SearchCriteria.m_szDatabase)
        dlgGetData = New FormTicketPrinter()
        dlgGetData.m_PARAM = GetDataParam

        Dim dlgPrint As New PrintDialog()
        dlgPrint.Document = GetDataParam.m_PrintDocument

        If Not (dlgPrint.ShowDialog(Me) = DialogResult.OK) Then
            dlgPrint.Dispose()
            dlgGetData.Dispose()
            Exit Sub
        End If

        dlgGetData.ShowDialog(Me)
        dlgGetData.Dispose()
        dlgPrint.Dispose()

    End Sub

    ''' <summary>
    ''' The print dialog only sets PrintDocumentTicketList's printer settings. Output then goes to a
    ''' print preview, with the BeginPrint and PrintPage handlers below producing the pages.
    ''' </summary>
    Private Sub PRINT_TICKET_LIST()
        PrintDocumentTicketList.DocumentName = "Ticket Search"

        Dim dlgPrint As New PrintDialog()
        dlgPrint.Document = PrintDocumentTicketList
        If (dlgPrint.ShowDialog(Me) <> DialogResult.OK) Then
            dlgPrint.Dispose()
            Return
        End If


        Dim rectWorking As Rectangle = SystemInformation.WorkingArea
        ' The preview is sized to three quarters of the working area in each direction. With a
        ' working width of 1600 the border is 200 on each side and the width 1200.
        Dim x_border As Integer = CType(rectWorking.Width / 8, Integer)
        Dim y_border As Integer = CInt(rectWorking.Height / 8)

        Dim Preview As New PrintPreviewDialog()
        Preview.Document = PrintDocumentTicketList
        Preview.WindowState = FormWindowState.Normal

        Preview.Width = rectWorking.Width - (x_border * 2)
        Preview.Height = rectWorking.Height - (y_border * 2)
        Preview.StartPosition = FormStartPosition.Manual

        Preview.ShowDialog(Me)

        Preview.Dispose()
        dlgPrint.Dispose()

    End Sub

    ''' <summary>
    ''' Layout and paging state for the list printout. BeginPrint calls Reset before each run, and
    ''' PrintPage treats page number 0 as the start of a run.
    ''' </summary>
    Private m_PrintData As New CTicketListPrintData()

    Private Sub PrintDocumentTicketList_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocumentTicketList.BeginPrint
        m_PrintData.Reset()
    End Sub

    Private Sub PrintDocumentTicketList_EndPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocumentTicketList.EndPrint
    End Sub

    ''' <summary>
    ''' Lays out the list as a table in the list's on-screen column order. On the first call of a
    ''' run it measures every header and printed cell to size the columns, then computes the page
    ''' layout. Each call fills one page with rows in one or more side-by-side bands, and sets
    ''' HasMorePages while rows remain.
    ''' </summary>
    Private Sub PrintDocumentTicketList_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocumentTicketList.PrintPage
        Dim G As Graphics = e.Graphics
        Dim rowheight As Integer = CType(m_PrintData.m_FontDetail.GetHeight(G), Integer)

        Dim nRows As Integer
        Dim nLeft As Integer
        Dim nTop As Integer

        Dim nColumnLeft As Integer
        Dim nRowTop As Integer

        Dim nLineTop As Integer
        Dim nColumnCount As Integer
        Dim bFirstRow As Boolean
        Dim multiline_spacer As Integer

        Dim col As CTicketPrintColumn
        Dim LVI As ListViewItem

        ' FIRST-PAGE RESET:
        If m_PrintData.m_nPageNumber = 0 Then
            ' first page:

            ' compute colum widths:
            Dim nColCount As Integer = ListViewTickets.Columns.Count
            Dim ListViewOrder(nColCount - 1) As Integer
            ' The order array lists column indexes left to right as displayed, so {2,0,1} means
            ' the third column shows first. Printing follows that order, while each column keeps
            ' hdr.Index to read the right SubItem.
            Win32API.ListView_GetColumnOrderArray(ListViewTickets, ListViewOrder)

            Dim hdr As ColumnHeader
            Dim nCol As Integer
            For nCol = 0 To UBound(ListViewOrder)
                hdr = ListViewTickets.Columns(ListViewOrder(nCol))

                col = New CTicketPrintColumn(hdr.Text, hdr.Index)

                Dim sz As SizeF = G.MeasureString(hdr.Text, m_PrintData.m_FontHeader)
                col.UpdateHeaderSize(CType(sz.Width, Integer), CType(sz.Height, Integer))

                ' Widths are measured only over the rows that will print, so a selection printout
                ' is sized to its own contents.
                If (m_PrintSelection.m_bPrintSelectionOnly) Then
                    For Each LVI In ListViewTickets.SelectedItems
                        sz = G.MeasureString(LVI.SubItems(hdr.Index).Text, m_PrintData.m_FontDetail)
                        col.UpdateDetailSize(CType(sz.Width, Integer), rowheight)
                    Next
                Else
                    For Each LVI In ListViewTickets.Items
                        sz = G.MeasureString(LVI.SubItems(hdr.Index).Text, m_PrintData.m_FontDetail)
                        col.UpdateDetailSize(CType(sz.Width, Integer), rowheight)
                    Next
                End If

                m_PrintData.m_PRINT_COLUMNS.Add(col)
            Next


            ' total width:
            Dim nTotalWidth As Integer = 0
            For Each col In m_PrintData.m_PRINT_COLUMNS
                nTotalWidth += col.ColumnWidth
            Next

            ' calcuate page layout:
            Call m_PrintData.ComputePageLayout(e.MarginBounds)

            ' start printing data from the beginning
            m_PrintData.m_nDataPosition = 0
        End If

        ' Pages count 1, 2 and so on. Only page 1 gets the title block with user, source, row
        ' count and search description, and the returned top is where the column headers start.
        m_PrintData.m_nPageNumber += 1

        nLeft = e.MarginBounds.X
        nTop = e.MarginBounds.Y

        If (m_PrintSelection.m_bPrintSelectionOnly) Then
            nRows = ListViewTickets.SelectedItems.Count
        Else
            nRows = ListViewTickets.Items.Count
        End If

        If m_PrintData.m_nPageNumber = 1 Then
            ' first page header (includes page title and search criteria description):
            nTop = m_PrintData.RenderFirstPageHeader(G, _
                                                     m_AppData.ServerUsername, _
                                                     nLeft, _
                                                     nTop, _
                                                     e.MarginBounds.Width, _
                                                     String.Format("{0}/{1}", m_AppData.m_szCenterName, m_AppData.m_szServerName), _
                                                     nRows, _
                                                     m_SearchCriteria.Describe(m_AppData.m_szCenterName))
        End If

        ' get header rows:
        nTop += m_PrintData.RenderColumnHeaders(G, nLeft, nTop)

        ' Rows start below the headers, and each new band on this page restarts at this same top.
        nLineTop = nTop

        nColumnCount = 1
        bFirstRow = True

        multiline_spacer = 0
        ' With multi-line rows, 8 units separate rows and a rule is drawn across the middle of
        ' that gap, 4 above each row's top, except above the first row of a band.
        If (m_PrintData.m_bMultiLineRows) Then multiline_spacer = 8

        ' Rows are placed while bands remain and rows are left. When the next row would cross the
        ' bottom margin, the next band starts one row width plus spacer to the right. With 3 bands
        ' per page and 40 rows fitting in a band, a page holds 120 rows.
        While (nColumnCount <= m_PrintData.m_nColumnsPerPage) AndAlso _
            (m_PrintData.m_nDataPosition < nRows)

            ' print as many rows as will fit:
            If (nTop + multiline_spacer + m_PrintData.m_nRowHeight <= e.MarginBounds.Bottom) Then

                If (m_PrintSelection.m_bPrintSelectionOnly) Then
                    LVI = ListViewTickets.SelectedItems(m_PrintData.m_nDataPosition)
                Else
                    LVI = ListViewTickets.Items(m_PrintData.m_nDataPosition)
                End If

                nRowTop = nTop
                nTop += multiline_spacer + m_PrintData.RenderDetailRow(G, LVI, nLeft, nTop)

                If (m_PrintData.m_bMultiLineRows) Then
                    If (bFirstRow) Then
                        bFirstRow = False
                    Else
                        G.DrawLine(Pens.Black, nLeft, CType(nRowTop - (multiline_spacer / 2), Integer), nLeft + m_PrintData.m_nRowWidth, CType(nRowTop - (multiline_spacer / 2), Integer))
                    End If
                End If

                m_PrintData.m_nDataPosition += 1

            Else ' new column:
                nColumnCount += 1

                nTop = nLineTop
                nLeft += m_PrintData.m_nRowWidth + m_PrintData.m_nColumnSpacer

                bFirstRow = True
            End If
        End While

        ' have more records?
        If (m_PrintData.m_nDataPosition < nRows) Then
            ' m_nDataPosition carries over, so the next PrintPage call continues from the first
            ' unprinted row.
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If

        'ALWAYS...
        'page number:
        Dim szText As String
        Dim szsizef As SizeF

        ' The page number is right-aligned and drawn from the bottom margin line downward, just
        ' below the area used by rows.
        szText = String.Format("Page {0}", m_PrintData.m_nPageNumber)
        szsizef = G.MeasureString(szText, m_PrintData.m_FontDetail)
        G.DrawString(szText, m_PrintData.m_FontDetail, m_PrintData.m_BrushBlack, _
                     CType(e.MarginBounds.Right - szsizef.Width, Single), e.MarginBounds.Bottom)

    End Sub

    ''' <summary>
    ''' Accepting the dialog clears the listed tickets and description. If the source actually
    ''' changed, switching to an archive resets the date ranges to the archive's own minimum and
    ''' maximum dates, creating the criteria if needed, and the search dialog opens at once when the
    ''' search button is enabled.
    ''' </summary>
    Private Sub btnDataSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDataSource.Click
        Me.Cursor = Cursors.WaitCursor

        Dim dr As DialogResult = DialogResult.Cancel
        Dim dlgDataSource As New FormDataSource()
        Dim eASO As AppData.SearchDataSource

        ' The old source is kept so a change made by the dialog can be detected afterwards.
        eASO = m_AppData.DataSource
        dlgDataSource.m_AppData = m_AppData
        dr = dlgDataSource.ShowDialog(Me)

        If dr = DialogResult.OK Then
            ListViewTickets.BeginUpdate()
            ListViewTickets.Items.Clear()
            ListViewTickets.EndUpdate()
            Label_SearchDescription.Text = ""

        End If

        dlgDataSource.Dispose()
        Me.Cursor = Cursors.Default
        UpdateUI()
        If m_AppData.DataSource <> eASO Then

            If (m_AppData.DataSource = AppData.SearchDataSource.ArchiveFile) Then
                'ARCHIVE USES DATE SELECTION CRITERIA:
                If m_SearchCriteria Is Nothing Then
                    m_SearchCriteria = New TicketSearchCriteria(m_AppData.GET_TICKET_COLUMNS())
                End If

                m_SearchCriteria.m_dtCompletedDate_From = m_AppData.ArchiveFile.Min_CompletedDate
                m_SearchCriteria.m_dtCompletedDate_To = m_AppData.ArchiveFile.Max_CompletedDate
                m_SearchCriteria.m_dtWorkDate_From = m_AppData.ArchiveFile.Min_WorkDate
                m_SearchCriteria.m_dtWorkDate_To = m_AppData.ArchiveFile.Max_WorkDate

            End If

            Select Case m_AppData.DataSource
                Case AppData.SearchDataSource.ArchiveFile

                Case AppData.SearchDataSource.LongTermServer

                Case AppData.SearchDataSource.MainServer

            End Select

            If btnNewSearch.Enabled Then
                btnNewSearch_Click(Nothing, Nothing)
            End If

        End If

    End Sub
    Private Sub btnCopyToClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyToClipboard.Click
        Dim dlg As FormCopyClipboard

        Me.Cursor = Cursors.WaitCursor
        dlg = New FormCopyClipboard
        ' The copy dialog receives the list view itself rather than the DataSet.
        dlg.m_ListViewTickets = ListViewTickets
        dlg.ShowDialog(Me)
        dlg.Dispose()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnEmailTickets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEmailTickets.Click

        Dim nTickets As Integer
        nTickets = ListViewTickets.SelectedItems.Count
        ' More than 100 selected rows are refused before the dialog opens. The dialog also
        ' receives the list view and the criteria's database name.
        If nTickets > 100 Then
            MsgBox("E-mail Delivery Limit of 100 Tickets Exceeded", MsgBoxStyle.Exclamation)
            Exit Sub
        End If


        Me.Cursor = Cursors.WaitCursor

        Dim dlg As New FormEmailTickets()

        dlg.m_AppData = m_AppData
        dlg.m_szDatabase = m_SearchCriteria.m_szDatabase
        dlg.m_ListViewTickets = ListViewTickets
        dlg.ShowDialog(Me)
        dlg.Dispose()
        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' Ctrl+A without Alt selects every item. Each change raises SelectedIndexChanged, so UpdateUI
    ''' runs once per item, and Handled stops further processing of the key.
    ''' </summary>
    Private Sub ListViewTickets_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListViewTickets.KeyDown
        'select all on CTRL-A:
        If e.KeyCode = Keys.A And e.Control And Not e.Alt Then

            Dim lvi As ListViewItem

            For Each lvi In ListViewTickets.Items
                lvi.Selected = True
            Next

            e.Handled = True
        End If

    End Sub

#Region "CMS DELIVER"
    ''' <summary>
    ''' Ctrl+Alt+Shift+F12 opens a query information dialog with the current criteria.
    ''' Ctrl+Alt+Shift+F11 runs a delivery tool over the selected rows only for one account name,
    ''' and any exception inside it is swallowed.
    ''' </summary>
    Private Sub Form1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.F12 And e.Alt And e.Control And e.Shift Then

            Dim dlg As FormQueryInfoDlg = New TicketSearch.FormQueryInfoDlg
            dlg.m_AppData = m_AppData
            dlg.m_SearchCriteria = m_SearchCriteria
            dlg.ShowDialog(Me)
            dlg.Dispose()
            dlg = Nothing

            e.Handled = True

        End If


        If (e.KeyCode = Keys.F11) And e.Alt And e.Control And e.Shift Then
            If m_AppData.m_Lanletra.account.ToUpper() = "CMS" Then

                Select Case 2

                    Case 1 'EML CFM DELIVERY --
                        If (ListViewTickets.SelectedItems.Count > 0) Then
                            Try
                                Dim szEmail As String = InputBox("Enter e-mail address for EMLCMF deliveries", "EMLCFM", "support@vendor.example")
                                If (szEmail.IndexOf("@") = -1) Then Exit Select
                                HELPER_EMLCFM_Delivery(szEmail)
                            Catch ex As Exception
                            End Try
                        End If

                    Case 2 'GET DELIVERY TICKET --
                        If (ListViewTickets.SelectedItems.Count > 0) Then
                            Try
                                ' The member code replaces a placeholder in each recalled ticket.
                                ' A TICKETS folder is created under the current directory if it is
                                ' missing.
                                Dim szCode As String = InputBox("Enter member code for tickets", "Member Code", "")
                                If Not (System.IO.Directory.Exists("TICKETS")) Then System.IO.Directory.CreateDirectory("TICKETS")
                                HELPER_GetDeliveryTicket(szCode)
                            Catch ex As Exception
                            End Try
                        End If
                End Select
            End If

        End If
    End Sub

    ''' <summary>
    ''' Sends one queue-resend command per selected ticket through the delivery channel, naming the
    ''' ticket as ticket-revision with the given address as destination. The replies are not
    ''' checked.
    ''' </summary>
    Private Sub HELPER_EMLCFM_Delivery(ByVal szEmail As String)
        Dim lvi As ListViewItem
        Dim dr As DataRow
        Dim szCommand As String

        Dim nCur As Integer = 0
        Dim nMax As Integer

        nMax = ListViewTickets.SelectedItems.Count

        For Each lvi In ListViewTickets.SelectedItems
            nCur += 1


            dr = DirectCast(lvi.Tag, DataRow)
            szCommand = String.Format("QUEUE EMLCFM TKT {0}-{1} RESEND DEST {2}", dr("ticket"), dr("revision"), szEmail)
            m_AppData.m_Lanletra.GetDeliveryCommand(szCommand, m_AppData.m_szDeliveries)

        Next


    End Sub

    ''' <summary>
    ''' For each selected ticket, recalls its text, skips replies starting with "ERR", and puts the
    ''' member code in place of the "MBRCOD " placeholder. It then parses the first line for header
    ''' fields and writes the ticket, behind a block of mail-style header lines, to its own text
    ''' file. nCur numbers the selected tickets from 1 and feeds the subject sequence, message id
    ''' and file name.
    ''' </summary>
    Private Sub HELPER_GetDeliveryTicket(ByVal szMemberCode As String)

        Dim lvi As ListViewItem
        Dim dr As DataRow
        Dim szCommand As String

        Dim nCur As Integer = 0
        Dim nMax As Integer

        nMax = ListViewTickets.SelectedItems.Count

        Dim nNextLineBreak_POS As Integer
        Dim szHEADERLINE As String
        Dim szMBRCOD As String
        Dim szDATE As String
        Dim szSEQ As String
        Dim szTICKET As String
        Dim szTYPE As String
        Dim szPRI As String
        Dim szCAT As String
        Dim szRecallTicket As String

        Dim SB As New System.Text.StringBuilder()

        nNextLineBreak_POS = 0
        For Each lvi In ListViewTickets.SelectedItems
            nCur += 1
            dr = DirectCast(lvi.Tag, DataRow)

            szCommand = String.Format("RECALL TKT {0}-{1} FMT 2", dr("ticket"), dr("revision"))
            szRecallTicket = m_AppData.m_Lanletra.GetDeliveryCommand(szCommand, m_AppData.m_szDeliveries)

            If Not (szRecallTicket.StartsWith("ERR")) Then
                szRecallTicket = szRecallTicket.Replace("MBRCOD ", szMemberCode + " ")
                ' The header line runs up to the first CR-LF. A reply without one makes Substring
                ' throw, which ends the loop and is swallowed by the caller's Try.
                nNextLineBreak_POS = szRecallTicket.IndexOf(ControlChars.CrLf)

                szHEADERLINE = szRecallTicket.Substring(0, nNextLineBreak_POS)
                ' The parse result is ignored; on a short line the fields keep the values from the
                ' previous ticket.
                Call HELPER_LORVEMEX_ParseTicketHeaderLine(szHEADERLINE, szMBRCOD, szDATE, _
                                                       szSEQ, szTICKET, szTYPE, szPRI, szCAT)

                ' The builder is reused, and setting Length to 0 empties it for each ticket.
                SB.Length = 0

                SB.AppendFormat("Received: from  [203.0.113.178] by mail.vendor.example{0}", ControlChars.CrLf)
                SB.AppendFormat("  (ArGoSoft Mail Server Pro for WinNT/2000/XP, Version 1.8 (1.8.7.5)); Wed, 28 May 2008 23:05:40 -0400{0}", ControlChars.CrLf)
                SB.AppendFormat("From: <tickets@onecall.example>{0}", ControlChars.CrLf)
                SB.AppendFormat("To: center@mail.vendor.example{0}", ControlChars.CrLf)
                SB.AppendFormat("Date: 28 May 2008 23:05:40 EDT{0}", ControlChars.CrLf)
                ' The subject pads the counter to five digits and appends the ticket's first
                ' character: the 7th ticket X123 gives "#00007X X123", followed by priority, type
                ' and category.
                SB.AppendFormat("Subject: LORVEMEX {0} {1}  #{2}{3} {4} {5} {6} {7}", szMemberCode, szDATE, nCur.ToString().PadLeft(5, "0"c), szTICKET.Substring(0, 1), szTICKET, szPRI, szTYPE, szCAT)
                SB.Append(ControlChars.CrLf)
                ' The message id pads the same counter to six digits.
                SB.AppendFormat("Message-ID: <20080528230540166-B{0}@onecall.example>{1}", nCur.ToString().PadLeft(6, "0"c), ControlChars.CrLf)
                SB.AppendFormat("MIME-Version: 1.0{0}", ControlChars.CrLf)
                SB.AppendFormat("X-Mailer: FENTETOR OCARS Pro 1.19a0{0}", ControlChars.CrLf)
                SB.AppendFormat("Content-Type: Text/Plain; Format=Fixed; charset=ISO-8859-1{0}", ControlChars.CrLf)
                SB.AppendFormat("Return-Path: <tickets@onecall.example>{0}", ControlChars.CrLf)
                SB.AppendFormat("X-Envelope-From: tickets@onecall.example{0}", ControlChars.CrLf)
                SB.AppendFormat("X-Envelope-To: center@mail.vendor.example{0}", ControlChars.CrLf)
                SB.Append(ControlChars.CrLf)
                SB.Append(szRecallTicket)
                SB.Append(ControlChars.CrLf)

                ' Files are named by local time to the minute on a 12-hour clock plus the counter.
                ' A second run within the same minute writes the same names and overwrites the
                ' earlier files.
                Me.HELPER_WriteFile(String.Format("TICKETS\{0}_{1}.txt", Now.ToString("yyyy-MM-dd-hh-mm"), nCur.ToString), SB)
            End If

        Next


    End Sub

    ''' <summary>
    ''' Overwrites the file with the builder's text, and exceptions propagate to the caller. SB is
    ''' ByRef but only read.
    ''' </summary>
    Private Sub HELPER_WriteFile(ByVal szFilename As String, ByRef SB As System.Text.StringBuilder)

        Dim SW As IO.StreamWriter

        SW = New IO.StreamWriter(szFilename)
        SW.Write(SB.ToString())
        SW.Close()
        SW = Nothing

    End Sub


    ''' <summary>
    ''' Splits on single spaces, so runs of spaces yield empty entries that still count toward
    ''' positions. Fewer than ten pieces returns False with the outputs untouched. Position 0 gives
    ''' the member code, 1 the sequence, 3 the date, 5 the ticket, 6 the priority, 7 the type and 9
    ''' the category; 2, 4 and 8 are skipped.
    ''' </summary>
    Private Function HELPER_LORVEMEX_ParseTicketHeaderLine(ByVal szLine As String, _
                                                       ByRef sz_MbrCod As String, ByRef sz_Date As String, ByRef sz_Seq As String, _
                                                       ByRef sz_Ticket As String, ByRef sz_Type As String, ByRef sz_Pri As String, _
                                                       ByRef sz_Cat As String) As Boolean

        'IRB1.CJ/ 2007142348 -> BXA000007001 TRC1 2A TRCQRY
        '01234567890123456789012345678901234567890123456789012345678
        '         1         2         3         4         5         6
        Dim aszLine As String() = szLine.Split(" "c)

        If (aszLine.Length < 10) Then Return False

        sz_MbrCod = aszLine(0)
        sz_Date = aszLine(3)
        sz_Seq = aszLine(1)
        sz_Ticket = aszLine(5)
        sz_Type = aszLine(7)
        sz_Pri = aszLine(6)
        sz_Cat = aszLine(9)

        Return True

    End Function

#End Region
End Class
