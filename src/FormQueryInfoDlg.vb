' Shows a dialog with the current user's account settings, member access and active query, plus
' tabs for search-limit rules and ticket counts. Load fills every field from the AppData passed
' in, then removes tab pages 2 through 5 unless the user's group begins with Admin. The two link
' handlers first fetch fresh data from the server through m_Lanletra. They store it, in AppData
' for rules and in a local list for counts, and only then redraw the matching list views. Callers
' must set m_AppData before the form loads, while m_SearchCriteria may stay Nothing.
#Region " Imports "

Imports System.Text
Imports System.ComponentModel

Imports CS_SearchCriteria

#End Region ' Imports

Public Class FormQueryInfoDlg

#Region " Class Member Declarations "

    ''' <summary>
    ''' Must be set before the form loads, because Load and both refresh paths read it without a
    ''' null check.
    ''' </summary>
    Public m_AppData As AppData = Nothing
    ''' <summary>
    ''' Optional; when it is Nothing, QueryDescription returns a placeholder instead of a
    ''' description and SQL.
    ''' </summary>
    Public m_SearchCriteria As TicketSearchCriteria = Nothing

    ''' <summary>
    ''' Holds the daily counts from the last successful server query, one string per day in the form
    ''' "yyyy-MM-dd|count", which REFRESH_TICKET_COUNT_UI splits back apart.
    ''' </summary>
    Private m_Data_TicketCounts As ArrayList = New ArrayList(1024)

#End Region ' Class Member Declarations

    Public Sub New()
        MyBase.New()

        '
        ' Required for Windows Form Designer support.
        '
        InitializeComponent()
    End Sub

    Private Sub FormQueryInfoDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitControls()

        ' The test is a case-sensitive prefix match, so any group name starting with Admin keeps
        ' all tabs, and every other group loses tab pages 2 through 5.
        If Not m_AppData.m_szUserIngroup.StartsWith("Admin") Then
            TabControl1.TabPages.Remove(Me.TabPage2)
            TabControl1.TabPages.Remove(Me.TabPage3)
            TabControl1.TabPages.Remove(Me.TabPage4)
            TabControl1.TabPages.Remove(Me.TabPage5)
        End If

    End Sub

    ''' <summary>
    ''' Must run only once per form instance, because it appends list view columns rather than
    ''' replacing them.
    ''' </summary>
    Private Sub InitControls()
        Me.txtLanletraINI.Text = m_AppData.m_szINI
        Me.txtUser.Text = m_AppData.ServerUsername.ToUpper
        Me.txtGroup.Text = m_AppData.m_szUserIngroup
        Me.txtChannel.Text = m_AppData.m_szUserChannel
        Me.txtPhone.Text = HelperFunc.FormatPhone(m_AppData.m_szUserPhone)
        Me.txtCompany.Text = m_AppData.m_szUserCompany
        Me.txtMemberAccess.Text = MemberAccessDescription()
        Me.txtSearchLimit_A.Text = m_AppData.UserSearchLimit_ACTUAL.ToString
        Me.txtSearchLimit_E.Text = m_AppData.UserSearchLimit_EFFECTIVE.ToString
        Me.txtQuery.Text = QueryDescription()

        Me.ListBoxAccess.Items.Add(String.Format("View Comments? {0}", IIf(m_AppData.CommentsTabVisible, "Yes", "No")))
        Me.ListBoxAccess.Items.Add(String.Format("View Verifies? {0}", IIf(m_AppData.VerifiesTabVisible, "Yes", "No")))
        Me.ListBoxAccess.Items.Add(String.Format("Phone OR Company Search? {0}", IIf(m_AppData.m_bPhoneOrCompany, "Yes", "No")))
        Me.ListBoxAccess.Items.Add(String.Format("LTS Lanletra Ticket Search Limit? {0}", IIf(m_AppData.GetLimitLTSearchForLanletra, "Yes", "No")))
        Me.ListBoxAccess.Items.Add(String.Format("Members Tab visible? {0}", IIf(m_AppData.MembersTabVisible, "Yes", "No")))
        Me.ListBoxAccess.Items.Add(String.Format("Voice Recordings? {0}", IIf(m_AppData.VoiceRecordingEnabled, "Yes", "No")))
        ' Retention days apply to the long-term server source only, so the line is shown only
        ' there.
        If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
            Me.ListBoxAccess.Items.Add(String.Format("LTS Retention: {0} days", m_AppData.m_nLongTermRetentionDays))
        End If

        Label_GroupChan.Text = String.Format("Group: {0}   Chan: {1}", m_AppData.m_szUserIngroup, m_AppData.m_szUserChannel)

        ListViewRules.Columns.Add("Limit Type", 80, HorizontalAlignment.Left)
        ListViewRules.Columns.Add("GROUP", 80, HorizontalAlignment.Left)
        ListViewRules.Columns.Add("CHAN", 80, HorizontalAlignment.Left)

        ListViewTicketsByDay.Columns.Add("Date", 80, HorizontalAlignment.Left)
        ListViewTicketsByDay.Columns.Add("Count", 80, HorizontalAlignment.Right)

        ListViewTicketsByMonth.Columns.Add("Date", 80, HorizontalAlignment.Left)
        ListViewTicketsByMonth.Columns.Add("Count", 80, HorizontalAlignment.Right)

        REFRESH_RULES()
    End Sub


    ''' <summary>
    ''' Rebuilds the rules list from the rules already cached in AppData without contacting the
    ''' server, which is why the refresh link reloads AppData first.
    ''' </summary>
    Private Sub REFRESH_RULES()
        ListViewRules.Items.Clear()
        Dim tickSearchLimit As CTicketSearchLimit
        Dim lvItm_Rule As ListViewItem

        Dim arraySearchLimits As ArrayList = m_AppData.SearchLimit_Rules_ArrayList
        For Each tickSearchLimit In arraySearchLimits
            lvItm_Rule = ListViewRules.Items.Add(tickSearchLimit.m_nLimitType.ToString)
            lvItm_Rule.SubItems.Add(tickSearchLimit.m_szIngroup)
            lvItm_Rule.SubItems.Add(tickSearchLimit.m_szChannel)
        Next

        Dim ch As ColumnHeader
        For Each ch In ListViewRules.Columns
            ' A width of -2 makes WinForms size each column to fit the wider of its header and its
            ' contents.
            ch.Width = -2
        Next ch
    End Sub

    ''' <summary>
    ''' Builds the text for txtMemberAccess: a full-access banner if that flag is set, then one
    ''' "code - name" line per member ID. With no member IDs it returns the banner alone, or "&lt;
    ''' Empty &gt;" when there is no full access either.
    ''' </summary>
    Private Function MemberAccessDescription() As String
        Dim sb As StringBuilder = New StringBuilder(1024)

        ' FULL member access:
        If m_AppData.m_bMemberAccess_FULL Then
            sb.Append("< Full Member Access >")
            sb.Append(ControlChars.NewLine)
        End If

        If m_AppData.m_USER_MEMBERS.Count = 0 Then
            If m_AppData.m_bMemberAccess_FULL = False Then
                sb.Append("< Empty >")
            End If
            Return sb.ToString
        End If

        Dim arrayMembers As ArrayList = m_AppData.GET_MEMBER_CODES_ARRAY
        Dim lMemberID As Integer
        Dim mbrX As CMemberCode
        For Each lMemberID In m_AppData.m_USER_MEMBERS
            ' Member IDs that GET_MEMBER cannot resolve are skipped without any message.
            mbrX = m_AppData.GET_MEMBER(lMemberID)
            If mbrX IsNot Nothing Then
                sb.AppendFormat("{0} - {1}{2}", mbrX.m_szMemberCode, mbrX.m_szName, ControlChars.NewLine)
            End If
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Returns a placeholder when no criteria are set. Otherwise it returns the criteria's plain
    ''' description followed by the SQL that GetSQL builds for the current AppData, each section
    ''' under its own heading.
    ''' </summary>
    Public Function QueryDescription() As String
        If m_SearchCriteria Is Nothing Then Return "< No Active Query >"

        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder(1024)

        ' Desc:
        sb.Append("DESCRIPTION:")
        sb.Append(ControlChars.NewLine)
        sb.Append(ControlChars.NewLine)

        sb.Append(m_SearchCriteria.Describe(m_AppData.m_szCenterName))

        sb.Append(ControlChars.NewLine)
        sb.Append(ControlChars.NewLine)
        sb.Append(ControlChars.NewLine)

        ' The Sql:
        sb.Append("SQL:")
        sb.Append(ControlChars.NewLine)
        sb.Append(ControlChars.NewLine)
        sb.Append(m_SearchCriteria.GetSQL(m_AppData))
        sb.Append(ControlChars.NewLine)
        sb.Append(ControlChars.NewLine)

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Redraws the rules list only when the server INI was loaded into AppData, and reports an
    ''' exception with the same message as a failed load.
    ''' </summary>
    Private Sub LinkLabel_RefreshRules_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel_RefreshRules.LinkClicked
        Try
            Me.Cursor = Cursors.WaitCursor
            If REFRESH_RULES_FROM_LANLETRA() Then
                REFRESH_RULES()
                MsgBox("Rules Refreshed from Server Successfully", MsgBoxStyle.Information)
            Else
                MsgBox("Error Refreshing Rules from Server", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox("Error Refreshing Rules from Server", MsgBoxStyle.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the server sends non-empty INI text and LOAD_LANLETRA_INI accepts it.
    ''' Both server sources issue the same getini command, while any other source leaves the text
    ''' empty and returns False. Exceptions also produce False.
    ''' </summary>
    Private Function REFRESH_RULES_FROM_LANLETRA() As Boolean
        Dim bResult As Boolean = False
        Dim szResult As String = String.Empty
        Try
            Select Case m_AppData.DataSource
                Case AppData.SearchDataSource.LongTermServer
                    szResult = m_AppData.m_Lanletra.GetCommand("getini", True)

                Case AppData.SearchDataSource.MainServer
                    szResult = m_AppData.m_Lanletra.GetCommand("getini", True)
            End Select

            If szResult.Length > 0 Then
                bResult = m_AppData.LOAD_LANLETRA_INI(szResult)
            End If

        Catch ex As Exception
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Follows the same fetch-then-redraw pattern as the rules link, using the per-day ticket count
    ''' query.
    ''' </summary>
    Private Sub LinkLabelCountTickets_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelCountTickets.LinkClicked
        Try
            Me.Cursor = Cursors.WaitCursor
            If REFRESH_TICKET_COUNT_FROM_LANLETRA() Then
                REFRESH_TICKET_COUNT_UI()
                MsgBox("Ticket Count Successfully Received", MsgBoxStyle.Information)
            Else
                MsgBox("Error Getting Ticket Count from Server", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox("Error Refreshing Rules from Server", MsgBoxStyle.Exclamation)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Fills m_Data_TicketCounts with per-day ticket totals. It returns False for archive files
    ''' (after showing its own message, so the caller's error box follows), when the result is not
    ''' exactly one table, or on an exception. The list is cleared only after a valid result, so
    ''' failures keep the previous counts.
    ''' </summary>
    Private Function REFRESH_TICKET_COUNT_FROM_LANLETRA() As Boolean
        Dim bResult As Boolean = False

        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder(256)

        Dim ds As System.Data.DataSet = Nothing

        Try
            Select Case m_AppData.DataSource
                Case AppData.SearchDataSource.ArchiveFile
                    MsgBox("Ticket Count Info from Archive Files not available.", MsgBoxStyle.Information)
                    Return False

                Case AppData.SearchDataSource.MainServer, AppData.SearchDataSource.LongTermServer
                    ' CONVERT style 121 gives yyyy-mm-dd hh:mi:ss.mmm, and varchar(10) keeps only
                    ' the date part, so grouping by it counts tickets per calendar day.
                    sb.Append("SELECT DISTINCT CONVERT(varchar(10), [completed], 121) AS d, COUNT(*) As c")
                    sb.Append(" FROM [Tickets] WITH (NOLOCK INDEX([Completed]))")
                    sb.Append(" GROUP BY CONVERT(varchar(10), [completed], 121)")
                    sb.Append(" ORDER BY CONVERT(varchar(10), [completed], 121)")
            End Select

            Dim sSql As String = sb.ToString

            ds = m_AppData.m_Lanletra.GetSqlDs(sSql, False)
            If ds IsNot Nothing AndAlso ds.Tables.Count = 1 Then
                Me.m_Data_TicketCounts.Clear()
                Dim row As System.Data.DataRow
                For Each row In ds.Tables(0).Rows
                    Me.m_Data_TicketCounts.Add(String.Format("{0}|{1}", row("d"), row("c")))
                Next
                bResult = True
            End If

        Catch ex As Exception
        Finally
            ' The DataSet is disposed whether or not the query succeeded, since its rows were
            ' already copied out as strings.
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Redraws both count lists from m_Data_TicketCounts, listing days as stored and summing them
    ''' into months keyed by yyyy-MM.
    ''' </summary>
    Private Sub REFRESH_TICKET_COUNT_UI()
        Me.ListViewTicketsByMonth.Items.Clear()
        Me.ListViewTicketsByDay.Items.Clear()

        Dim kvMonth As CKeyCount = Nothing
        Dim hsMonths As New Hashtable(64)
        Dim szDataItem As String
        Dim newWord As String
        Dim ticket_count As Integer
        Dim lvItm As ListViewItem
        For Each szDataItem In Me.m_Data_TicketCounts

            Dim words As String() = szDataItem.Split(New [Char]() {"|"c})
            ' A malformed entry makes Parse throw, and the exception is caught by the click
            ' handler's Try block.
            Dim ticket_day As DateTime = DateTime.Parse(words(0))
            ticket_count = Integer.Parse(words(1))

            lvItm = Me.ListViewTicketsByDay.Items.Add(ticket_day.ToString("yyyy-MM-dd"))
            lvItm.SubItems.Add(ticket_count.ToString)

            newWord = ticket_day.ToString("yyyy-MM")
            ' For example, two days with 12 and 30 tickets in the same month produce one CKeyCount
            ' whose m_nCount is 42.
            If hsMonths.ContainsKey(newWord) Then
                kvMonth = DirectCast(hsMonths(newWord), CKeyCount)
                kvMonth.m_nCount += ticket_count
            Else
                kvMonth = New CKeyCount(newWord, ticket_count)
                hsMonths.Add(newWord, kvMonth)
            End If
        Next

        ' Months are listed in Hashtable enumeration order, which does not follow insertion or
        ' date order.
        For Each kvpMonth As DictionaryEntry In hsMonths
            kvMonth = DirectCast(kvpMonth.Value, CKeyCount)
            lvItm = Me.ListViewTicketsByMonth.Items.Add(kvMonth.m_szKey)
            lvItm.SubItems.Add(kvMonth.m_nCount.ToString)
        Next

    End Sub

End Class
