' Shows a progress form while a worker thread rebuilds Form1's ticket ListView from its data set
' and search criteria, then closes itself. On load the form starts FormRefreshTicketsThread with
' the Form1 reference. The worker hands REFRESH_TICKETS to Form1's thread with Invoke, and that
' method fills the columns and rows and reports progress through StatusUpdate codes. When the fill
' returns or throws, the worker raises Stopped, and the form switches to its own thread to close.
' Failures are stored as text in Form1's application data rather than shown.
Option Explicit On 

Public Class FormRefreshTickets
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be assigned before the form is shown, because Load passes it straight to the worker,
    ''' which reads the list, data set, criteria and sorter from it.
    ''' </summary>
    Public m_Form1 As Form1 = Nothing

    ''' <summary>
    ''' Created only in Load; WithEvents is what connects the Handles clauses below.
    ''' </summary>
    Private WithEvents m_RefreshTicketsThread As FormRefreshTicketsThread = Nothing

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub FormRefreshTickets_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_RefreshTicketsThread = New FormRefreshTicketsThread
        m_RefreshTicketsThread.Start(Me.m_Form1)
    End Sub

    Private Sub m_RefreshTicketsThread_Started() Handles m_RefreshTicketsThread.Started

    End Sub


    ''' <summary>
    ''' nPosition doubles as a command code: -1 resets the bar to the range 0..nTotal, -2 switches
    ''' the label to the sorting phase, and any other value is a row count. With 120 rows the calls
    ''' are (-1,120), (50,120), (100,120), (120,120), (-2,120).
    ''' </summary>
    Private Sub m_RefreshTicketsThread_StatusUpdate(ByVal nPosition As Integer, ByVal nTotal As Integer) Handles m_RefreshTicketsThread.StatusUpdate
        Select Case nPosition
            Case -1 : Me.theProgressBar.Minimum = 0 : Me.theProgressBar.Maximum = nTotal : Me.theProgressBar.Value = 0
            Case -2 : Me.Label_Operation.Text = "Sorting ..."
            Case Else
                ' Clamping keeps Value within Maximum, since a progress bar rejects values outside
                ' its range.
                If nPosition >= nTotal Then
                    Me.theProgressBar.Value = Me.theProgressBar.Maximum
                Else
                    Me.theProgressBar.Value = nPosition
                End If
        End Select
    End Sub

    Private Sub m_RefreshTicketsThread_Stopped(ByVal bSuccess As Boolean) Handles m_RefreshTicketsThread.Stopped
        If Me.InvokeRequired Then
            ' Stopped arrives on the worker thread, so the handler re-queues itself on the form's
            ' thread before closing; BeginInvoke lets the worker finish without waiting for the
            ' close.
            Me.BeginInvoke(New Action(Of Boolean)(AddressOf m_RefreshTicketsThread_Stopped), bSuccess)
            Return
        End If
        ' we are done ...
        Me.Close()
    End Sub


End Class

#Region "FormRefreshTickets Thread"
Public Class FormRefreshTicketsThread
    ''' <summary>
    ''' Started and Stopped are raised on the worker thread, StatusUpdate on the UI thread that
    ''' fills the list; their handlers run on those threads.
    ''' </summary>
    Public Event StatusUpdate(ByVal nPosition As Integer, ByVal nTotal As Integer)
    Public Event Started()
    Public Event Stopped(ByVal bSuccess As Boolean)

    Private m_Thread As Threading.Thread
    ''' <summary>
    ''' Set by Start and read by both Run and REFRESH_TICKETS.
    ''' </summary>
    Private m_Form1 As Form1 = Nothing
    Public Sub New()

    End Sub

    Public Sub Start(ByVal theForm1 As Form1)
        m_Form1 = theForm1

        Dim ts As New Threading.ThreadStart(AddressOf Run)
        m_Thread = New Threading.Thread(ts)
        m_Thread.Name = "FormRefreshTicketsThread"
        ' Start returns at once; Run continues on the new named thread.
        m_Thread.Start()
    End Sub

    Public Sub Run()
        RaiseEvent Started()

        ' Invoke blocks this thread until REFRESH_TICKETS finishes on Form1's thread, so
        ' Stopped(True) follows a complete fill, and an exception thrown during the fill lands in
        ' the Catch below.
        Try
            ' The list belongs to the UI thread, so the filling is handed to it.
            m_Form1.Invoke(New MethodInvoker(AddressOf REFRESH_TICKETS))
            RaiseEvent Stopped(True)
        Catch ex As Exception
            ' Message, source and stack trace are joined with blank lines; Stopped(False) still
            ' closes the progress form.
            m_Form1.m_AppData.m_szLastError = ex.Message & vbNewLine & vbNewLine & ex.Source & vbNewLine & vbNewLine & ex.StackTrace
            RaiseEvent Stopped(False)
        End Try
    End Sub

    ' Insures that the table of tickets has columns exactly as described in the search
    ' criteria.
    Public Sub REFRESH_TICKETS()
        Dim lvwTickets As System.Windows.Forms.ListView = m_Form1.ListViewTickets
        Dim criteria As TicketSearchCriteria = m_Form1.m_SearchCriteria
        Dim ds_Tickets As DataSet = m_Form1.m_DS_Tickets
        Dim oLvwCol As ListViewColumnSorter = m_Form1.m_lvcsTickets

        Dim lvi As System.Windows.Forms.ListViewItem

        ' Repainting and layout are held off while every item is rebuilt.
        lvwTickets.BeginUpdate()
        lvwTickets.SuspendLayout()

        lvwTickets.Items.Clear()
        lvwTickets.Columns.Clear()
        ' With no sorter attached, each added item is not placed by a comparison.
        lvwTickets.ListViewItemSorter = Nothing

        Dim oCol As CTicketColumn
        For Each oCol In criteria.m_COLUMNS
            lvwTickets.Columns.Add(oCol.ColumnLabel, 80, HorizontalAlignment.Left)
        Next

        ' Only the first table is displayed, and every criteria column must name one of its
        ' columns, since cells are read by ColumnName.
        Dim t As DataTable = ds_Tickets.Tables(0)
        Dim oRow As DataRow
        Dim nTotalRows As Integer = t.Rows.Count()
        Dim nCurRow As Integer = 0

        RaiseEvent StatusUpdate(-1, nTotalRows)
        For Each oRow In t.Rows
            Dim bFirstColumn As Boolean = True

            ' Loop thru all columns and add to ListView
            Dim bValue As Boolean
            Dim dtValue As DateTime
            Dim szValue As String

            ' Columns follow criteria order, so the first becomes the item text and the rest its
            ' subitems, matching the headers added above; with no criteria columns no items are
            ' created.
            For Each oCol In criteria.m_COLUMNS
                If bFirstColumn Then
                    'the first column operates on Add() ...
                    bFirstColumn = False
                    ' DBNull is tested before the type, so a null shows "<null>" in any column;
                    ' Bit becomes Yes/No and DateTime is shown to the minute in 24-hour form.
                    If IsDBNull(oRow(oCol.ColumnName)) Then
                        lvi = lvwTickets.Items.Add("<null>")
                    ElseIf oCol.ColumnType = CTicketColumn.TicketColumnType.Type_Bit Then
                        bValue = CType(oRow(oCol.ColumnName), Boolean)
                        lvi = lvwTickets.Items.Add(IIf(bValue, "Yes", "No"))
                    ElseIf oCol.ColumnType = CTicketColumn.TicketColumnType.Type_DateTime Then
                        dtValue = CType(oRow(oCol.ColumnName), DateTime)
                        lvi = lvwTickets.Items.Add(dtValue.ToString("yyyy-MM-dd HH:mm"))
                    ElseIf oCol.ColumnType = CTicketColumn.TicketColumnType.Type_String Then
                        szValue = CType(oRow(oCol.ColumnName), String)
                        lvi = lvwTickets.Items.Add(szValue)
                    Else
                        ' This escapes through Invoke to Run, which records it and reports
                        ' failure.
                        Throw New Exception("Internal Error: Unknown Column Type Encountered!")
                    End If
                    ' Tag keeps the source DataRow so an item can be traced back to its data.
                    lvi.Tag = oRow
                Else
                    'subsequent columns ALL do an add ...
                    If IsDBNull(oRow(oCol.ColumnName)) Then
                        lvi.SubItems.Add("<null>")
                    ElseIf oCol.ColumnType = CTicketColumn.TicketColumnType.Type_Bit Then
                        bValue = CType(oRow(oCol.ColumnName), Boolean)
                        lvi.SubItems.Add(IIf(bValue, "Yes", "No"))
                    ElseIf oCol.ColumnType = CTicketColumn.TicketColumnType.Type_DateTime Then
                        dtValue = CType(oRow(oCol.ColumnName), DateTime)
                        lvi.SubItems.Add(dtValue.ToString("yyyy-MM-dd HH:mm"))
                    ElseIf oCol.ColumnType = CTicketColumn.TicketColumnType.Type_String Then
                        szValue = CType(oRow(oCol.ColumnName), String)
                        lvi.SubItems.Add(szValue)
                    Else
                        Throw New Exception("Internal Error: Unknown Column Type Encountered!")
                    End If
                End If
            Next

            ' Update Progress Meter
            nCurRow = nCurRow + 1
            ' Progress goes out every 50 rows and on the last row, so a total like 120 still
            ' reaches 120; with no rows only -1 and -2 are sent.
            If (nCurRow Mod 50 = 0) Or _
                (nCurRow >= nTotalRows) Then
                RaiseEvent StatusUpdate(nCurRow, nTotalRows)
            End If
        Next

        RaiseEvent StatusUpdate(-2, nTotalRows)

        Dim theColumnHeader As System.Windows.Forms.ColumnHeader
        For Each theColumnHeader In lvwTickets.Columns
            ' A width of -2 makes the ListView size each column to fit its header and contents.
            theColumnHeader.Width = -2
        Next

        'sort the display with column 0 as ascending ...
        oLvwCol.SortColumn = 0
        ' The shared sorter is reset to column 0, ascending, case-insensitive text, replacing any
        ' earlier sort choice.
        oLvwCol.Order = SortOrder.Ascending
        oLvwCol.CompareMethod = ListViewColumnSorter.ListViewColumnSorterCompareType.CaseInsensitiveStringCompare
        lvwTickets.Sort()

        'now durn it, bind ...
        lvwTickets.EndUpdate()
        ' The sorter is attached only after EndUpdate, so later sorts of this list use these
        ' settings.
        lvwTickets.ListViewItemSorter = oLvwCol

        lvwTickets.ResumeLayout()
    End Sub

End Class
#End Region
