' Keeps the state behind one ticket search window and answers its rights questions.
' LOAD_LANLETRA_INI turns the server's key=value text into settings plus two rule lists.
' GET_STARTUP_SQL builds a fifteen-statement batch whose results LOAD_STARTUP_DATA reads by
' position into the user row and the reference lists, and the rule properties then match those
' rules against the user's group and channel. Lookups follow m_DataSource: the main server lists,
' the long-term lists rebuilt by SetDataSource_LongTermServer, or an opened archive file that
' answers member, table and index questions itself. m_Lanletra must be assigned before
' GET_STARTUP_SQL, the Server accessors or the long-term bootstrap run, and the INI load must
' succeed before the startup data is read.
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Text
Imports System.IO

''' <summary>
''' Holds one search window's state: the server's parsed INI settings, the reference lists read
''' by LOAD_STARTUP_DATA, the signed-in user's channel, group and member rights, and the source
''' searches run against. The rule properties below key on m_szUserIngroup and m_szUserChannel.
''' They give meaningful answers only after LOAD_LANLETRA_INI has filled the rule lists and
''' LOAD_STARTUP_DATA has read the user row.
''' </summary>
Public Class AppData
    ''' <summary>
    ''' The values start at 1, so no member equals zero. m_DataSource starts at MainServer and
    ''' changes only through SetDataSource_MainServer, SetDataSource_LongTermServer,
    ''' SetDataSource_Archive and ArchiveFile_CLOSE.
    ''' </summary>
    Public Enum SearchDataSource
        MainServer = 1
        LongTermServer = 2
        ArchiveFile = 3
    End Enum

    ''' <summary>
    ''' Main server connection. ServerHostname, ServerPort, ServerUsername, ServerPassword and
    ''' ServerLoginTime read straight from it, and GET_STARTUP_SQL, IsOperator and the long-term
    ''' bootstrap go through those accessors, so it must be assigned before any of them runs.
    ''' </summary>
    Public m_Lanletra As Lanletra = Nothing
    ''' <summary>
    ''' Raw INI text as last given to LOAD_LANLETRA_INI, stored even when that call then rejects it.
    ''' Bare CRs are widened to CRLF only when the text holds no CRLF at all. The parse reads the
    ''' argument, not this copy.
    ''' </summary>
    Public m_szINI As String = String.Empty
    ''' <summary>
    ''' Connection to the long-term server. SetDataSource_LongTermServer builds a new one for every
    ''' entry it tries, and the queries that fill the LTS lists run through it.
    ''' </summary>
    Public m_LanletraLTS As Lanletra = Nothing
    Public m_SearchWindowColumnOrder As New TicketSearch.CSavedColumnOrder()
    ''' <summary>
    ''' Current search source. The DataSource property exposes it read-only, and the routing members
    ''' (HAVE_MEMBER, the GET_MEMBER functions, HAVE_DB_INDEX, HAVE_TICKET_TABLE) branch on it.
    ''' </summary>
    Private m_DataSource As SearchDataSource = SearchDataSource.MainServer
    ''' <summary>
    ''' Opened archive file. While the source is ArchiveFile, member, table and index questions are
    ''' passed to it, so it must not be Nothing then. SetDataSource_Archive and ArchiveFile_CLOSE
    ''' set it together with the source.
    ''' </summary>
    Private m_Archive As CTicketArchiveMDB = Nothing
    Public m_szThisEXEName As String = ""
    Public m_szVersion As String = ""
    Public m_szVersionOnServer As String = ""
    ''' <summary>
    ''' Text forms of this machine's addresses, appended by GetLocalIPAddresses without clearing.
    ''' __HELPER_SkipLTS compares their leading octets with long-term server entries. While the list
    ''' is empty, every 10. or 192.168. entry is skipped whenever more than one entry is configured.
    ''' </summary>
    Public m_LOCAL_IP As New System.Collections.ArrayList(8)
    ''' <summary>
    ''' Set from the deliveries key, keeping only the text before the first comma, so "a,b" becomes
    ''' "a".
    ''' </summary>
    Public m_szDeliveries As String = String.Empty
    ' The VGIN ortho map service (vgin_url in the server settings).
    Public m_szVginUrl As String = "https://gismaps.virginia.gov/arcgis/services/VBMP2006_2007/MapServer"
    ''' <summary>
    ''' Message for the last failure. Most functions here set it before returning False.
    ''' SetDataSource_LongTermServer clears it on entry, and a successful call elsewhere leaves an
    ''' older message in place.
    ''' </summary>
    Public m_szLastError As String = ""
    Public m_bBilling_Logged As Boolean = False
    Public m_szBilling_CompanyName As String = ""
    Public m_szBilling_ContactName As String = ""

    ''' <summary>
    ''' The next six fields are reset by every LOAD_LANLETRA_INI call. The name, center,
    ''' defaultstate, defaultst and company keys are required there: an absent key leaves its field
    ''' Nothing and the load fails with INI/1 to INI/5, checked in that order.
    ''' </summary>
    Public m_szServerName As String = Nothing
    Public m_szCenterName As String = Nothing
    ''' <summary>
    ''' Reset to 10 on each INI load and replaced by ticketlength only when that value passes
    ''' IsNumeric.
    ''' </summary>
    Public m_nTicketLength As Integer = 10
    Public m_szDefaultState As String = Nothing
    Public m_szDefaultST As String = Nothing
    Public m_szCenterCompany As String = Nothing
    ''' <summary>
    ''' Set by ticketsearch_ticket_response_searching; it is one of the three conditions that
    ''' TicketResponseSearchingEnabled combines.
    ''' </summary>
    Public m_bTicketResponseSearching As Boolean = True
    ''' <summary>
    ''' When True, GET_STARTUP_SQL puts a SELECT 1 where the Members query would go and
    ''' LOAD_STARTUP_DATA skips LOAD_MEMBER_CODES, so m_MEMBER_CODES keeps whatever it held before.
    ''' Unlike the fields above it is not reset on reload, so a later INI without
    ''' is_long_term_server keeps the old value.
    ''' </summary>
    Public m_bIsLongTermServer As Boolean = False
    Public m_bMappingAvailable As Boolean = True
    Public m_bQuickMapGridding As Boolean = False
    Public m_bQuickMapGridlets As Boolean = False
    ''' <summary>
    ''' Long-term server entries as "host" or "host:port", in INI order, which is the order
    ''' SetDataSource_LongTermServer tries them. Cleared at the start of each INI load.
    ''' SetDataSource_LongTermServer_BOOTSTRAP appends the main server's host and port.
    ''' </summary>
    Public m_LONG_TERM_SERVER As New System.Collections.ArrayList(4)
    ''' <summary>
    ''' Retention in days, read from the long-term server's System_Variables. It is zeroed at the
    ''' start of each long-term query attempt and stays 0 when no usable value is found.
    ''' </summary>
    Public m_nLongTermRetentionDays As Integer = 0
    ''' <summary>
    ''' Forced back to False at the end of LOAD_LANLETRA_INI when no lanletra_lts entry was read, so
    ''' callers can act on it without checking the server list.
    ''' </summary>
    Public m_bSwitchToLTSAtStartup As Boolean = False
    ''' <summary>
    ''' Earliest completed date, from startup result 13; it stays MinValue when that result is NULL.
    ''' MaxSearchDays counts days from it. From MinValue the span is far above 366, so the cap
    ''' applies.
    ''' </summary>
    Public m_dtMinTicketsCompletedDate As DateTime = System.DateTime.MinValue
    Public m_bMemberDeliverFlag As Boolean = False
    Public m_bNoRequireMemberShowBit As Boolean = False
    ''' <summary>
    ''' Set by ticketsearch_allow_phone_or_company and True until that key says otherwise.
    ''' </summary>
    Public m_bPhoneOrCompany As Boolean = True
    ''' <summary>
    ''' Nothing until a voicerecording key is read. LOAD_LANLETRA_INI does not reset it, so a
    ''' reload without that key keeps the previous list.
    ''' </summary>
    Public m_VoiceRecordingServers() As String = Nothing

    ''' <summary>
    ''' Looks up a ticket type abbreviation case-insensitively in the list from startup result 5 and
    ''' returns the first match's description. An unknown abbreviation comes back unchanged, so
    ''' "XYZ" returns "XYZ" and the caller still has something to display.
    ''' </summary>
    Public Function GetTicketTypeDescription(ByVal szTicketType As String) As String
        Dim ct As CTicketType
        For Each ct In m_TICKET_TYPES
            If (String.Compare(ct.m_szAbbrev, szTicketType, True) = 0) Then
                Return ct.m_szDescription
            End If
        Next
        Return szTicketType
    End Function

    ' INI-SECTION-DATA
    Public m_szLongTermServerDatabase As String = Nothing
    ''' <summary>
    ''' Names of the yearly long-term databases: the base name, one character and a four-digit year.
    ''' HAVE_LTS_DATABASE_YEAR tests membership here, and HAVE_DB_INDEX requires an index in every
    ''' entry.
    ''' </summary>
    Public m_LTS_DATABASES As New System.Collections.ArrayList(16)
    ''' <summary>
    ''' Each entry has the form "[database]..table". HAVE_TICKET_TABLE compares against it either in
    ''' full or by suffix.
    ''' </summary>
    Public m_LTS_TABLES As New System.Collections.ArrayList(64)
    ''' <summary>
    ''' Each entry has the form "[database]..table.index", which matches the composite HAVE_DB_INDEX
    ''' builds for the long-term source.
    ''' </summary>
    Public m_LTS_INDEXES As New System.Collections.ArrayList(128)
    Public m_szLTSEmailCacheFilename As String = String.Empty
    ''' <summary>
    ''' Defaults to "000". LOAD_STARTUP_DATA also turns an empty channel from the Users row into
    ''' "000", so rule matching never sees an empty channel after a successful load.
    ''' </summary>
    Public m_szUserChannel As String = "000"
    Public m_szUserIngroup As String = ""
    Public m_szUserPhone As String = ""
    Public m_szUserCompany As String = ""
    ''' <summary>
    ''' Integer member ids from startup result 1. It is emptied when a -1 id is found, which sets
    ''' m_bMemberAccess_FULL instead.
    ''' </summary>
    Public m_USER_MEMBERS As New System.Collections.ArrayList(8)
    Public m_bMemberAccess_FULL As Boolean = False
    ''' <summary>
    ''' Comma list built from m_USER_MEMBERS. It is empty when the user has no ids or has full
    ''' access. UserSearchLimit_EFFECTIVE tests only whether it is empty.
    ''' </summary>
    Public m_szUserMembers As String = ""
    ''' <summary>
    ''' Limit rules from the ticketsearch_limit_ keys, in INI order, rebuilt on each INI load. The
    ''' order matters: UserSearchLimit_ACTUAL takes the first match in a tier and
    ''' UserSearchLimit_EFFECTIVE takes the last.
    ''' </summary>
    Public m_TICKET_SEARCH_LIMITS As New System.Collections.ArrayList(16)
    ''' <summary>
    ''' Fallback from ticketsearch_maxdays_default, used by MaxSearchDays when no MaxSearchDays rule
    ''' matches. It is not reset by an INI reload.
    ''' </summary>
    Public m_nMaxSearchDaysDefault As Integer = 7
    ''' <summary>
    ''' Rights rules from the other ticketsearch_ keys, in INI order and cleared on each INI load.
    ''' Each property below filters this list by rule type before calling Matches.
    ''' </summary>
    Public m_TICKET_SEARCH_RIGHTS As New System.Collections.ArrayList(32)
    Public m_Ortho_Adjustments As New TicketSearch.COrthoAdjustments()

    ''' <summary>
    ''' Finds the configured limit in three tiers: rules matching group and channel, then group
    ''' only, then channel only, each judged by the rule's own Matches_ method. Within a tier the
    ''' first rule in INI order wins, and later tiers are not consulted. With no match at all the
    ''' answer is PhoneOrMember. LOAD_STARTUP_DATA uses this raw value to decide whether an account
    ''' with no members may sign in.
    ''' </summary>
    Public ReadOnly Property UserSearchLimit_ACTUAL() As TicketSearch.SearchLimit
        Get
            Dim tsl As TicketSearch.CTicketSearchLimit
            For Each tsl In m_TICKET_SEARCH_LIMITS
                If (tsl.Matches_GROUP_AND_CHANNEL(m_szUserIngroup, m_szUserChannel) = True) Then Return tsl.m_nLimitType
            Next
            For Each tsl In m_TICKET_SEARCH_LIMITS
                If (tsl.Matches_GROUP(m_szUserIngroup, m_szUserChannel) = True) Then Return tsl.m_nLimitType
            Next
            For Each tsl In m_TICKET_SEARCH_LIMITS
                If (tsl.Matches_CHANNEL(m_szUserIngroup, m_szUserChannel) = True) Then Return tsl.m_nLimitType
            Next
            ' Fallback when no rule in any tier matches, including when no limit keys were
            ' configured.
            Return TicketSearch.SearchLimit.PhoneOrMember
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, not a copy. Anything a caller adds or removes changes what both limit
    ''' properties answer until the next INI load.
    ''' </summary>
    Public ReadOnly Property SearchLimit_Rules_ArrayList() As System.Collections.ArrayList
        Get
            Return m_TICKET_SEARCH_LIMITS
        End Get
    End Property

    ''' <summary>
    ''' Uses the same three tiers as UserSearchLimit_ACTUAL but keeps looping, so within a tier the
    ''' last matching rule in INI order wins. The found limit is then softened for users with no
    ''' member list. A user with no matching rule gets Phone or PhoneOrMember, depending on that
    ''' list.
    ''' </summary>
    Public ReadOnly Property UserSearchLimit_EFFECTIVE() As TicketSearch.SearchLimit
        Get
            Dim tsl As TicketSearch.CTicketSearchLimit
            Dim nLimit As TicketSearch.SearchLimit = TicketSearch.SearchLimit.NoLimits
            Dim bFound As Boolean
            bFound = False
            For Each tsl In m_TICKET_SEARCH_LIMITS
                If (tsl.Matches_GROUP_AND_CHANNEL(m_szUserIngroup, m_szUserChannel) = True) Then
                    bFound = True
                    nLimit = tsl.m_nLimitType
                End If
            Next
            If (bFound = False) Then
                For Each tsl In m_TICKET_SEARCH_LIMITS
                    If (tsl.Matches_GROUP(m_szUserIngroup, m_szUserChannel) = True) Then
                        bFound = True
                        nLimit = tsl.m_nLimitType
                    End If
                Next
            End If
            If (bFound = False) Then
                For Each tsl In m_TICKET_SEARCH_LIMITS
                    If (tsl.Matches_CHANNEL(m_szUserIngroup, m_szUserChannel) = True) Then
                        bFound = True
                        nLimit = tsl.m_nLimitType
                    End If
                Next
            End If
            ' Adjusts a found limit when m_szUserMembers is empty, which is the case both for
            ' users with no member rows and for full-access users. Member becomes NoLimits and
            ' PhoneAndMember becomes Phone. PhoneOrMember becomes NoLimits with full access and
            ' Phone without it. Phone and NoLimits pass through unchanged, and so does every limit
            ' when a member list exists.
            If (bFound = True) Then
                If (m_szUserMembers.Length = 0) Then
                    Select Case nLimit
                        Case TicketSearch.SearchLimit.Member
                            Return TicketSearch.SearchLimit.NoLimits
                        Case TicketSearch.SearchLimit.PhoneAndMember
                            Return TicketSearch.SearchLimit.Phone
                        Case TicketSearch.SearchLimit.PhoneOrMember
                            If (m_bMemberAccess_FULL = True) Then
                                Return TicketSearch.SearchLimit.NoLimits
                            Else
                                Return TicketSearch.SearchLimit.Phone
                            End If
                    End Select
                End If
                Return nLimit
            End If
            ' No rule matched. A full-access user also lands in the Phone branch here, because the
            ' -1 row leaves m_szUserMembers empty.
            If (m_szUserMembers.Length = 0) Then
                Return TicketSearch.SearchLimit.Phone
            End If
            Return TicketSearch.SearchLimit.PhoneOrMember
        End Get
    End Property

    ''' <summary>
    ''' True as soon as any LTSLanletraTicketsOnlyLimit rule matches the user. With no such rule
    ''' configured the answer is False.
    ''' </summary>
    Public ReadOnly Property GetLimitLTSearchForLanletra() As Boolean
        Get
            Dim tsr As TicketSearch.CTicketSearchRights
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.LTSLanletraTicketsOnlyLimit) Then
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Get
    End Property

    Public ReadOnly Property TicketResponseSearchingEnabled() As Boolean
        Get
            ' All three must hold: the INI flag, a Ticket_Responses table in the current source,
            ' and at least one loaded response type. HAVE_TICKET_TABLE follows DataSource, so the
            ' answer can change when the user switches between main, long-term and archive
            ' sources. The plain And evaluates every part even when the flag is False.
            Return (m_bTicketResponseSearching And HAVE_TICKET_TABLE("Ticket_Responses") And m_RESPONSE_TYPES_HASH.Count > 0)
        End Get
    End Property

    ''' <summary>
    ''' True unless some MemberAccessNoCheck rule matches the user, so with no
    ''' ticketsearch_memberaccess_nocheck key the check applies to everyone. LOAD_STARTUP_DATA uses
    ''' it to let a Member-limited account with no member rows sign in.
    ''' </summary>
    Public ReadOnly Property MemberAccessCheck() As Boolean
        Get
            Dim tsr As TicketSearch.CTicketSearchRights
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.MemberAccessNoCheck) Then
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        Return False
                    End If
                End If
            Next
            Return True
        End Get
    End Property

    Public ReadOnly Property UserHasMemberAccess(ByVal szMemberCode As String) As Boolean
        Get
            If (m_bMemberAccess_FULL = True) Then
                Return True
            End If
            Dim bHasAccess As Boolean
            Dim dr As System.Data.DataRow
            For Each dr In m_USER_MEMBERS
            Next
            Return bHasAccess
        End Get
    End Property

    ''' <summary>
    ''' Only MemberMapDataViewByMemberAccess rules count, and the first one that matches decides:
    ''' True for users without full access, False for full-access users. When no such rule matches,
    ''' or none is configured, the answer is False.
    ''' </summary>
    Public ReadOnly Property MemberMapDataViewByMemberAccess() As Boolean
        'Search for a rule of rights that match both the ingroup and the channel
        Get
            Dim nCount As Integer = 0
            Dim tsr As TicketSearch.CTicketSearchRights
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.MemberMapDataViewByMemberAccess) Then
                    nCount = nCount + 1
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        If (m_bMemberAccess_FULL = True) Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Either member data view rule type counts, and one match is enough. Unlike the tab properties
    ''' below, having no such rules gives False, so the view stays hidden unless a rule grants it.
    ''' </summary>
    Public ReadOnly Property MemberMapDataViewVisible() As Boolean
        Get
            Dim nCount As Integer = 0
            Dim tsr As TicketSearch.CTicketSearchRights
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.MemberMapDataView Or tsr.m_nRightsType = TicketSearch.SearchRights.MemberMapDataViewByMemberAccess) Then
                    nCount = nCount + 1
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        Return True
                    End If
                End If
            Next
            If (nCount = 0) Then
                Return False
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Opt-in list: with no VerifiesTab rule configured the tab shows for everyone. Once at least
    ''' one such rule exists, only matching users see it. Because ticketsearch_verifies skips empty
    ''' values, a line reading ticketsearch_verifies= adds no rule and leaves the tab visible to
    ''' all.
    ''' </summary>
    Public ReadOnly Property VerifiesTabVisible() As Boolean
        Get
            Dim tsr As TicketSearch.CTicketSearchRights
            Dim nCount As Integer = 0
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.VerifiesTab) Then
                    nCount = nCount + 1
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        Return True
                    End If
                End If
            Next
            If (nCount = 0) Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Same visibility rule as VerifiesTabVisible, applied to the MembersTab rules from
    ''' ticketsearch_members.
    ''' </summary>
    Public ReadOnly Property MembersTabVisible() As Boolean
        Get
            Dim tsr As TicketSearch.CTicketSearchRights
            Dim nCount As Integer = 0
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.MembersTab) Then
                    nCount = nCount + 1
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        Return True
                    End If
                End If
            Next
            If (nCount = 0) Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Same visibility rule as VerifiesTabVisible, applied to the PolygonTab rules from
    ''' ticketsearch_polygon.
    ''' </summary>
    Public ReadOnly Property PolygonTabVisible() As Boolean
        Get
            Dim tsr As TicketSearch.CTicketSearchRights
            Dim nCount As Integer = 0
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.PolygonTab) Then
                    nCount = nCount + 1
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        Return True
                    End If
                End If
            Next
            If (nCount = 0) Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Same visibility rule as VerifiesTabVisible, applied to the CommentsTab rules from
    ''' ticketsearch_comments.
    ''' </summary>
    Public ReadOnly Property CommentsTabVisible() As Boolean
        Get
            Dim tsr As TicketSearch.CTicketSearchRights
            Dim nCount As Integer = 0
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.CommentsTab) Then
                    nCount = nCount + 1
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        Return True
                    End If
                End If
            Next
            If (nCount = 0) Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Defaults to False: with no ticketsearch_force_account_operator rule nobody is forced, and
    ''' any matching rule of that type returns True.
    ''' </summary>
    Public ReadOnly Property ForceOperator() As Boolean
        Get
            Dim tsr As TicketSearch.CTicketSearchRights
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.ForceOperator) Then
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Defaults to False: the data source choice is offered only to users matched by a
    ''' ticketsearch_datasource_enabled rule.
    ''' </summary>
    Public ReadOnly Property DataSourceEnabled() As Boolean
        Get
            Dim tsr As TicketSearch.CTicketSearchRights
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.DataSourceEnabled) Then
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The first matching VoiceRecording rule decides, and it still needs at least one server from
    ''' the voicerecording key. A voicerecording key with an empty value splits into one empty
    ''' entry, which counts here as one server.
    ''' </summary>
    Public ReadOnly Property VoiceRecordingEnabled() As Boolean
        Get
            Dim tsr As TicketSearch.CTicketSearchRights
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.VoiceRecording) Then
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        Return (m_VoiceRecordingServers IsNot Nothing AndAlso m_VoiceRecordingServers.Length >= 1)
                    End If
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The first matching MaxSearchDays rule decides. A positive rule value is returned as it
    ''' stands. Zero or less means the window reaches back to the earliest completed ticket, capped
    ''' at 366. With no matching rule the INI default applies, raised as the comment below
    ''' describes.
    ''' </summary>
    Public ReadOnly Property MaxSearchDays() As Integer
        Get
            Dim tsr As TicketSearch.CTicketSearchRights
            For Each tsr In m_TICKET_SEARCH_RIGHTS
                If (tsr.m_nRightsType = TicketSearch.SearchRights.MaxSearchDays) Then
                    If (tsr.Matches(m_szUserIngroup, m_szUserChannel) = True) Then
                        If (tsr.m_nValue > 0) Then
                            Return tsr.m_nValue
                        Else
                            Dim dtNow As System.DateTime = System.DateTime.Now()
                            Dim ts As TimeSpan = dtNow.Subtract(m_dtMinTicketsCompletedDate)
                            ' Adds one day to the elapsed span. After the cap, CInt rounds to the
                            ' nearest whole day and another 1 is added. Example: an earliest
                            ' completion 100.4 days ago gives 101.4, CInt gives 101, and 102 is
                            ' returned. One 400 days ago gives 401.0, which is over 366, so 366 is
                            ' returned.
                            Dim dbl As Double = ts.TotalDays + 1.0
                            If (dbl > 366.0) Then
                                Return 366
                            End If
                            Return CInt(dbl) + 1
                        End If
                    End If
                End If
            Next
            ' This needs m_szCenterName, which LOAD_LANLETRA_INI guarantees is set when it
            ' succeeds. Centers whose name starts with the tested prefix keep the plain
            ' default. Every other center raises it to at least 32 for users whose effective
            ' limit is not NoLimits. Example: a default of 7 gives 32, and 45 stays 45.
            If (Me.m_szCenterName.StartsWith("NCOC") = False) AndAlso (Me.UserSearchLimit_EFFECTIVE <> TicketSearch.SearchLimit.NoLimits) Then
                Return System.Math.Max(32, m_nMaxSearchDaysDefault)
            End If
            Return m_nMaxSearchDaysDefault
        End Get
    End Property

    ''' <summary>
    ''' Read-only. The SetDataSource_ functions and ArchiveFile_CLOSE are the only writers of the
    ''' underlying field.
    ''' </summary>
    Public ReadOnly Property DataSource() As AppData.SearchDataSource
        Get
            Return m_DataSource
        End Get
    End Property
    ''' <summary>
    ''' The setter closes the archive it replaces if that archive is open, and drops it. It then
    ''' stores the new value without opening it and without changing m_DataSource.
    ''' SetDataSource_Archive and ArchiveFile_CLOSE are the members that keep the archive and the
    ''' source in step.
    ''' </summary>
    Public Property ArchiveFile() As CTicketArchiveMDB
        Get
            Return m_Archive
        End Get
        Set(ByVal Value As CTicketArchiveMDB)
            If (m_Archive Is Nothing = False) Then
                If (m_Archive.IsOpen = True) Then
                    m_Archive.Close()
                End If
                m_Archive = Nothing
            End If
            m_Archive = Value
        End Set
    End Property

    ''' <summary>
    ''' Closes and drops the archive, then falls back to MainServer only if the archive was the
    ''' current source, so a long-term source stays selected. With no archive present, only that
    ''' source check runs.
    ''' </summary>
    Public Sub ArchiveFile_CLOSE()
        If (m_Archive Is Nothing = False) Then
            If (m_Archive.IsOpen = True) Then
                m_Archive.Close()
            End If
            m_Archive = Nothing
        End If
        If (m_DataSource = SearchDataSource.ArchiveFile) Then
            m_DataSource = SearchDataSource.MainServer
        End If
    End Sub

    ''' <summary>
    ''' Leaving the long-term source does not drop m_LanletraLTS or the long-term database, table
    ''' and index lists. The next SetDataSource_LongTermServer call rebuilds them.
    ''' </summary>
    Public Sub SetDataSource_MainServer()
        ' The archive is closed only when it is the current source. An archive stored through the
        ' ArchiveFile setter while another source is active stays open.
        If (Me.DataSource = SearchDataSource.ArchiveFile) Then
            Me.ArchiveFile_CLOSE()
        End If
        m_DataSource = SearchDataSource.MainServer
    End Sub

    ''' <summary>
    ''' Tries the long-term path against the main server itself. The main host and port are appended
    ''' as an entry, and the main credentials are used with bUseCurrentOnly set, so only entries
    ''' whose host equals the main hostname are attempted. Example: a main server at host h, port
    ''' 8080 appends "h:8080". Each call appends another copy, and only the next INI load clears the
    ''' list.
    ''' </summary>
    Public Function SetDataSource_LongTermServer_BOOTSTRAP() As Boolean
        Me.m_LONG_TERM_SERVER.Add(String.Format("{0}:{1}", Me.ServerHostname, Me.ServerPort))
        Return SetDataSource_LongTermServer(Me.ServerUsername, Me.ServerPassword, True)
    End Function

    Public Function __HELPER_SkipLTS(ByVal szLTS_Address As String) As Boolean
        If (szLTS_Address.StartsWith("10.") = True) Then
            Dim bLocalHasThis As Boolean = False
            Dim szLocalAddr As String
            For Each szLocalAddr In m_LOCAL_IP
                If (szLocalAddr.StartsWith("10.") = True) Then
                    bLocalHasThis = True
                End If
            Next
            If (bLocalHasThis = False) Then
                Return True
            End If
        End If

        If (szLTS_Address.StartsWith("192.168.") = True) Then
            Dim bLocalHasThis As Boolean = False
            Dim szLocalAddr As String
            For Each szLocalAddr In m_LOCAL_IP
                If (szLocalAddr.StartsWith("192.168.") = True) Then
                    bLocalHasThis = True
                End If
            Next
            If (bLocalHasThis = False) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Tries the configured entries in order and keeps the first that passes every step: three
    ''' connection tries, the GetIni database name, the retention variables, the yearly database
    ''' list, then table and index metadata for each yearly database. Success switches DataSource to
    ''' LongTermServer. A step that throws moves on to the next entry, with m_szLastError describing
    ''' the failure. The account and password go unchanged to each new Lanletra.
    ''' </summary>
    Public Function SetDataSource_LongTermServer(ByVal szAccount As String, ByVal szPassword As String, Optional ByVal bUseCurrentOnly As Boolean = False) As Boolean
        'Called at startup (AutoStart) and also called when the user wishes to query long-term storage data.
        If (m_LONG_TERM_SERVER.Count = 0) Then
            ' Nothing is configured, so the call fails before any connection is made and without
            ' changing the source.
            m_szLastError = "No Long-Term Server Configuration"
            Return False
        End If
        Dim bSuccess As Boolean = False
        m_szLastError = ""
        Dim nPort As Integer
        Dim szLTSAddress As String
        Dim szErrorText As String = Nothing
        Dim bSuccessParsley As Boolean
        Dim DR As System.Data.DataRow
        Dim DS As System.Data.DataSet
        Dim DT As System.Data.DataTable
        Dim nFor As Integer

        For Each szLTSAddress In m_LONG_TERM_SERVER
            ' Private-range filtering applies only when there is more than one entry, so a lone
            ' entry is tried even if its range is absent locally. The plain And still calls
            ' __HELPER_SkipLTS for a lone entry but ignores its result. The next branch also
            ' passes over entries starting with "192." when the process user name equals the
            ' literal tested there.
            If (m_LONG_TERM_SERVER.Count > 1) And (__HELPER_SkipLTS(szLTSAddress) = True) Then
            ElseIf (System.Environment.UserName = "CMS") And (szLTSAddress.StartsWith("192.")) Then
            Else
                Dim szLTS As String
                ' Splits "host:port" at the first colon, so "lts1:8081" gives host lts1 and port
                ' 8081; without a colon the port is 80. A colon at position 0 does not count, so
                ' ":8081" is taken whole as the host. This parse sits before the Try, so a
                ' non-numeric port throws out of the method.
                If (szLTSAddress.IndexOf(":") > 0) Then
                    szLTS = szLTSAddress.Substring(0, szLTSAddress.IndexOf(":"))
                    nPort = Integer.Parse(szLTSAddress.Substring(szLTSAddress.IndexOf(":") + 1))
                Else
                    szLTS = szLTSAddress
                    nPort = 80
                End If
                ' With bUseCurrentOnly, only entries whose host matches the main server's
                ' hostname, ignoring case, are attempted; the port is not compared. Other entries
                ' are passed over without touching m_LanletraLTS.
                If (bUseCurrentOnly = False) OrElse (String.Compare(szLTS, Me.ServerHostname, True) = 0) Then
                    ' The connection object is replaced before the attempt. After a failure,
                    ' m_LanletraLTS refers to the last entry tried even though DataSource is
                    ' unchanged.
                    m_LanletraLTS = Nothing
                    m_LanletraLTS = New Lanletra(szLTS, nPort, szAccount, szPassword)
                    Try
                        bSuccessParsley = False
                        Dim sb As New System.Text.StringBuilder(2048)
                        ' Up to three checks through Lanletra.ParsleyEx, and the first True ends
                        ' the retries. If all three fail, the entry is abandoned with a connection
                        ' message naming host and port, and Continue For moves to the next entry.
                        For nFor = 1 To 3
                            If Lanletra.ParsleyEx(szLTS, nPort, szErrorText) = True Then
                                bSuccessParsley = True
                                Exit For
                            End If
                        Next
                        If (bSuccessParsley = False) Then
                            m_szLastError = String.Format("Error Connecting to Long-Term Server ({0}:{1})", szLTS, nPort)
                            Continue For
                        End If

                        ' The reply must exist and must not start with ERR. After its line breaks
                        ' are removed it must start with "DB=", and the rest is the long-term
                        ' database base name. Example: the reply "DB=Archive" plus CRLF gives base
                        ' name "Archive". Each failure throws to the Catch below, which records
                        ' the message and tries the next entry.
                        Dim szV As String = m_LanletraLTS.GetCommand("GetIni;DB=", True)
                        If (szV Is Nothing) Then
                            Throw New System.Exception("Error Getting Long-Term Server Parameters")
                        ElseIf (szV.StartsWith("ERR")) Then
                            Throw New System.Exception(szV)
                        End If
                        szV = szV.Replace(vbCr, "").Replace(vbLf, "").Trim()
                        If (szV.StartsWith("DB=") = False) Then
                            Throw New System.Exception("Error Getting Long-Term Server Parameters")
                        End If

                        m_szLongTermServerDatabase = szV.Substring(3)

                        Dim szSQL As String
                        ' ORDER BY [name] DESC puts LONGTERM_RETENTION_DAYS before
                        ' LONGTERM_RETENTION, and the code reads the last row. So
                        ' LONGTERM_RETENTION wins when both are present, and either one is used
                        ' when it is alone.
                        szSQL = "SELECT [name], [value] FROM [System_Variables] WHERE [name] IN ('LONGTERM_RETENTION','LONGTERM_RETENTION_DAYS') ORDER BY [name] DESC"
                        DS = m_LanletraLTS.GetSqlDs(szSQL, False)
                        If (HelperFunc.IsValidDataSet(DS) = False) Then Throw New System.Exception("Error Getting Long-Term Server Database System Variables")
                        m_nLongTermRetentionDays = 0
                        If (DS.Tables(0).Rows.Count > 0) Then
                            DR = DS.Tables(0).Rows(DS.Tables(0).Rows.Count - 1)
                            Dim szLTSVar As String = CType(DR.Item("value"), String).Trim()
                            If (szLTSVar.Length > 0) Then
                                m_nLongTermRetentionDays = Integer.Parse(szLTSVar)
                                ' Values under 30 are read as years and turned into days: 7
                                ' becomes 2555, while 90 stays 90 days. A blank value leaves 0. A
                                ' non-numeric value throws from Integer.Parse into the Catch.
                                If (m_nLongTermRetentionDays < 30) Then m_nLongTermRetentionDays = m_nLongTermRetentionDays * 365
                            End If
                        End If
                        DR = Nothing
                        DS.Dispose() : DS = Nothing

                        ' Lists yearly databases named after the base name. In LIKE the underscore
                        ' matches any one character, and the brackets require four digits with the
                        ' first from 1 to 9. For base "Archive" this matches "Archive_2016".
                        ' Single quotes in the base name are doubled before it goes into the
                        ' literal.
                        szSQL = String.Format("SELECT [name] FROM [master]..[sysdatabases] where name like '{0}_[1-9][0-9][0-9][0-9]'", m_szLongTermServerDatabase.Replace("'", "''"))
                        DS = m_LanletraLTS.GetSqlDs(szSQL, False)
                        If (HelperFunc.IsValidDataSet(DS) = False) Then Throw New System.Exception("Error Getting Long-Term Server Database List")
                        Dim szVar As String
                        m_LTS_DATABASES.Clear()
                        For Each DR In DS.Tables(0).Rows
                            szVar = CStr(DR.Item("name"))
                            Me.m_LTS_DATABASES.Add(szVar)
                        Next
                        DS.Dispose()
                        ' An entry with no yearly databases counts as failed, so the next entry
                        ' gets a chance.
                        If (m_LTS_DATABASES.Count = 0) Then Throw New System.Exception("No Long-Term Storage Databases Found")

                        sb.Length = 0
                        For Each szVar In m_LTS_DATABASES
                            ' Builds one SELECT per yearly database into a single batch, each
                            ' prefixing table names with "[database]..". The reply must hold
                            ' exactly one table per database, and EC2 enforces this before the
                            ' results are flattened into m_LTS_TABLES.
                            szSQL = String.Format("SELECT '[{0}]..' + [name] AS 'name' FROM [{0}]..[sysobjects] WHERE [type] IN ('U','S');{1}", szVar, vbCrLf)
                            sb.Append(szSQL)
                        Next
                        szSQL = sb.ToString()
                        DS = m_LanletraLTS.GetSqlDs(szSQL, False)
                        If (HelperFunc.IsValidDataSet(DS) = False) Then Throw New System.Exception("Error Getting Long-Term Server Database Metadata [EC1]")
                        If (DS.Tables.Count <> m_LTS_DATABASES.Count) Then Throw New System.Exception("Error Getting Long-Term Server Database Metadata [EC2]")
                        ' The clear happens only after both checks pass, so a failure in the query
                        ' or the table count leaves the previous table list in place.
                        m_LTS_TABLES.Clear()
                        For Each DT In DS.Tables
                            For Each DR In DT.Rows
                                Dim szVarTMP As String = CStr(DR.Item("name"))
                                Me.m_LTS_TABLES.Add(szVarTMP)
                            Next
                        Next
                        DR = Nothing : DT = Nothing
                        DS.Dispose() : DS = Nothing

                        sb.Length = 0
                        For Each szVar In m_LTS_DATABASES
                            ' Indexes use the same batching: one query per yearly database,
                            ' returning table_name as "[database]..table" with each index name,
                            ' limited to indexes whose used value is nonzero. EC4 again requires
                            ' one result table per database.
                            sb.AppendFormat("SELECT DISTINCT '[{0}]..' + so.name AS table_name, i.name AS index_name", szVar)
                            sb.AppendFormat(" FROM [{0}]..sysindexes AS i", szVar)
                            sb.AppendFormat(" INNER JOIN [{0}]..sysindexkeys AS ic ON i.id = ic.id AND i.indid = ic.indid AND i.used <> 0", szVar)
                            sb.AppendFormat(" INNER JOIN [{0}]..sysobjects AS so ON i.id = so.id", szVar)
                            sb.Append(" ORDER BY [table_name], [index_name];")
                        Next
                        szSQL = sb.ToString()
                        DS = m_LanletraLTS.GetSqlDs(szSQL, False)
                        If (HelperFunc.IsValidDataSet(DS) = False) Then Throw New System.Exception("Error Getting Long-Term Server Database Metadata [EC3]")
                        If (DS.Tables.Count <> m_LTS_DATABASES.Count) Then Throw New System.Exception("Error Getting Long-Term Server Database Metadata [EC4]")
                        m_LTS_INDEXES.Clear()
                        For Each DT In DS.Tables
                            For Each DR In DT.Rows
                                ' Stored as "[database]..table.index", for example
                                ' "[A_2016]..T.ix", which is the form HAVE_DB_INDEX rebuilds for
                                ' comparison.
                                Dim szVarTMP As String = String.Format("{0}.{1}", DR.Item("table_name"), DR.Item("index_name"))
                                Me.m_LTS_INDEXES.Add(szVarTMP)
                            Next
                        Next
                        DR = Nothing : DT = Nothing
                        DS.Dispose() : DS = Nothing
                        ' Success is set only after every list is rebuilt, and Exit For stops the
                        ' loop so later entries are not tried.
                        bSuccess = True
                        Exit For
                    Catch ex As Exception
                        ' Any failure after the connection check lands here, and the loop goes on
                        ' to the next entry. Lists already cleared and refilled from the failed
                        ' entry, such as m_LTS_DATABASES, keep that entry's contents.
                        m_szLastError = String.Format("Error Connecting to Long-Term Server:{0}{0}{1}", vbCrLf, ex.Message)
                    End Try
                End If
            End If
        Next


        ' If no entry succeeded, the source stays as it was. The generic message covers the case
        ' where every entry was filtered out and nothing set m_szLastError.
        If (bSuccess = False) Then
            If (m_szLastError.Length = 0) Then m_szLastError = "Error Connecting to Long-Term Server (2)"
            Return False
        End If
        m_DataSource = SearchDataSource.LongTermServer
        Return True
    End Function

    ''' <summary>
    ''' With an archive source the archive answers. Otherwise the code is compared
    ''' case-insensitively against m_MEMBER_CODES for both the main and long-term sources, because
    ''' the long-term path loads no member list of its own. The argument is ByRef but is not changed
    ''' here.
    ''' </summary>
    Public Function HAVE_MEMBER(ByRef szMemberCode As String) As Boolean
        If (Me.DataSource = SearchDataSource.ArchiveFile) Then
            Return m_Archive.HAVE_MEMBER(szMemberCode)
        End If

        Dim memberCode As TicketSearch.CMemberCode
        For Each memberCode In m_MEMBER_CODES
            If (String.Compare(memberCode.m_szMemberCode, szMemberCode, True) = 0) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Builds "&lt;base&gt;_&lt;year&gt;" and tests it with ArrayList.Contains, which uses String
    ''' equality and is therefore case-sensitive. Example: base "Archive" with "2016" looks for
    ''' "Archive_2016".
    ''' </summary>
    Public Function HAVE_LTS_DATABASE_YEAR(ByVal szYear As String) As Boolean
        Dim szDatabase As String = String.Format("{0}_{1}", Me.m_szLongTermServerDatabase, szYear)
        Return m_LTS_DATABASES.Contains(szDatabase)
    End Function

    ''' <summary>
    ''' ArchiveFile_CLOSE runs first and drops back to MainServer if an archive was current. If the
    ''' new file fails to open, its LastError is copied and m_Archive stays Nothing. The source is
    ''' then whatever ArchiveFile_CLOSE left, so a long-term source survives a failed archive open.
    ''' </summary>
    Public Function SetDataSource_Archive(ByVal szFilenameMDB As String) As Boolean
        ArchiveFile_CLOSE()
        m_Archive = New CTicketArchiveMDB(szFilenameMDB)
        If (m_Archive.Open() = False) Then
            m_szLastError = m_Archive.LastError
            m_Archive = Nothing
            Return False
        End If
        m_DataSource = SearchDataSource.ArchiveFile
        Return True
    End Function

    ''' <summary>
    ''' Case-insensitive: a channel or group of "web" in any letter case counts.
    ''' </summary>
    Public ReadOnly Property IsWebUser() As Boolean
        Get
            If (m_szUserChannel.ToUpper() = "WEB") Then Return True
            If (m_szUserIngroup.ToUpper() = "WEB") Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Exact, case-sensitive test of whether the main login account is in the operator list from
    ''' startup result 9. Which groups count as operators depends on the center-specific query in
    ''' GET_STARTUP_SQL.
    ''' </summary>
    Public ReadOnly Property IsOperator() As Boolean
        Get
            Dim szCheck As String = Me.ServerUsername
            Return m_USER_OPERATORS.Contains(szCheck)
        End Get
    End Property

    ''' <summary>
    ''' These accessors read from m_Lanletra and throw NullReferenceException if called before it
    ''' is assigned.
    ''' </summary>
    Public ReadOnly Property ServerHostname() As String
        Get
            Return m_Lanletra.web_host
        End Get
    End Property

    Public ReadOnly Property ServerPort() As Integer
        Get
            Return m_Lanletra.web_port
        End Get
    End Property

    Public ReadOnly Property ServerUsername() As String
        Get
            Return m_Lanletra.account
        End Get
    End Property

    Public ReadOnly Property ServerPassword() As String
        Get
            Return m_Lanletra.password
        End Get
    End Property

    Public ReadOnly Property ServerLoginTime() As System.DateTime
        Get
            Return m_Lanletra.login_time
        End Get
    End Property

    ''' <summary>
    ''' Returns argument 0 up to and including its last backslash, so "C:\Apps\Search.exe" gives
    ''' "C:\Apps\". With no backslash, or no arguments, it returns an empty string.
    ''' </summary>
    Public Shared Function GetApplicationPath() As String
        Dim szArgs() As String = System.Environment.GetCommandLineArgs()
        Dim szPath As String = ""
        If (szArgs.Length > 0) Then
            Dim nLastSlash As Integer = szArgs(0).LastIndexOf("\")
            If (nLastSlash >= 0) Then
                szPath = szArgs(0).Substring(0, nLastSlash + 1)
            End If
        End If
        Return szPath
    End Function

    ''' <summary>
    ''' Reads launch values from the single argument after the program name. The text between the
    ''' last "?" and the first "#" is hex-decoded, and its first six characters and the rest are
    ''' passed to Crypto.f. The result must split on commas into exactly six fields: host, port,
    ''' user name, password, login time and application name. The login time must fall within 24
    ''' hours of the local clock. The ByRef outputs are written as soon as the six fields exist, so
    ''' a later rejection can leave them filled.
    ''' </summary>
    Public Shared Function ParseCommandLineArguments(ByRef szHost As String, ByRef nPort As Integer, ByRef szUsername As String,
     ByRef szPassword As String, ByRef szDateTime As String, ByRef szAppName As String, ByRef szError As String) As Boolean
        Dim szArguments(-1) As String
        Try
            szError = ""
            szArguments = System.Environment.GetCommandLineArgs()
            ' Anything other than exactly one argument returns False with szError left empty,
            ' which lets callers tell a plain start from a malformed link.
            If (szArguments.Length <> 2) Then Return False
            Dim szEncoded As String = ""
            Dim nQMLPosition As Integer = szArguments(1).LastIndexOf("?")
            Dim nPound As Integer = szArguments(1).IndexOf("#")
            ' The "#" must come at least two characters after the "?", so the encoded part is
            ' never empty. Example: "x?0A1B#" yields "0A1B", while "x#?0A1B" fails with both
            ' positions in the message.
            If ((nQMLPosition >= 0) And (nPound > nQMLPosition + 1)) Then
                szEncoded = szArguments(1).Substring(nQMLPosition + 1, nPound - nQMLPosition - 1)
            Else
                szError = String.Format("Invalid Argument Format (2) ({0},{1})", nQMLPosition, nPound)
                Return False
            End If
            Dim szHexDecodeData As String = Crypto.HexDecode(szEncoded)
            Dim szDecodedArguments As String = Crypto.f(szHexDecodeData.Substring(0, 6), False, szHexDecodeData.Substring(6))
            szArguments = szDecodedArguments.Split(",".ToCharArray())
            If (szArguments.Length <> 6) Then
                szError = String.Format("Invalid Argument Format (3)({0})", szArguments.Length)
                Return False
            End If
            szHost = szArguments(0)
            ' Val reads leading digits and gives 0 for text without any, so a bad port does not
            ' throw here.
            nPort = CInt(Val(szArguments(1)))
            szUsername = szArguments(2)
            szPassword = szArguments(3)
            szDateTime = szArguments(4)
            szAppName = szArguments(5)
            Dim dtLogin As System.DateTime = System.DateTime.Parse(szDateTime)
            Dim ts As TimeSpan = dtLogin.Subtract(System.DateTime.Now())
            ' Rejects times more than 24 hours from now in either direction. Example: a link
            ' stamped 30 hours ahead gives TotalHours 30 and fails, while one 23 hours old gives
            ' -23 and passes. An unparsable time throws from DateTime.Parse into the Catch.
            If ((ts.TotalHours > 24.0) Or (ts.TotalHours < -24.0)) Then
                szError = String.Format("Application Link Expired!{0}{0}Verify your computer is set to the correct time.{0}You can get the offical time from www.time.gov{0}If running from a web page, hit refresh.", vbCrLf)
                Return False
            End If
        Catch ex As Exception
            szError = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' States from startup result 3, one CState per row, in [state] order.
    ''' </summary>
    Private m_STATES As New System.Collections.ArrayList(128)
    ''' <summary>
    ''' The only loader here that catches its own errors. A row that the CState constructor rejects
    ''' empties the list, sets m_szLastError and returns False, which LOAD_STARTUP_DATA turns into
    ''' the DT-03 message. The other loaders return True and let constructor exceptions reach their
    ''' caller.
    ''' </summary>
    Private Function LOAD_STATES(ByRef DT As System.Data.DataTable) As Boolean
        Dim dc As System.Data.DataColumn = Nothing
        Dim dr As System.Data.DataRow = Nothing
        Dim state As CState = Nothing
        If (m_STATES.Count > 0) Then m_STATES.Clear()
        Try
            For Each dr In DT.Rows
                state = New CState(dr)
                m_STATES.Add(state)
            Next
            Return True
        Catch ex As Exception
            m_szLastError = String.Format("Error Loading States:{0}{0}{1}", vbCrLf, ex.Message)
            m_STATES.Clear()
            Return False
        End Try
    End Function

    Public Function GET_STATES() As System.Collections.ArrayList
        Return m_STATES
    End Function

    'SELECT * FROM [Members] ORDER BY [code]
    Private m_MEMBER_CODES As New System.Collections.ArrayList(2048)
    ''' <summary>
    ''' Linear search by id, with the archive answering when it is the source. An unknown id gives
    ''' an empty string.
    ''' </summary>
    Public Function GET_MEMBER_CODE(ByVal nMemberID As Integer) As String
        If (Me.DataSource = SearchDataSource.ArchiveFile) Then Return m_Archive.GET_MEMBER_CODE(nMemberID)
        Dim member As TicketSearch.CMemberCode
        For Each member In m_MEMBER_CODES
            If (member.m_nMemberID = nMemberID) Then
                Return member.m_szMemberCode
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Same lookup as GET_MEMBER_CODE, but it returns the whole record, or Nothing for an unknown
    ''' id.
    ''' </summary>
    Public Function GET_MEMBER(ByVal nMemberID As Integer) As CMemberCode
        If (Me.DataSource = SearchDataSource.ArchiveFile) Then Return m_Archive.GET_MEMBER(nMemberID)
        Dim member As CMemberCode
        For Each member In m_MEMBER_CODES
            If (member.m_nMemberID = nMemberID) Then
                Return member
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Compares codes with = rather than the case-insensitive String.Compare that HAVE_MEMBER uses.
    ''' An unknown code gives an empty string.
    ''' </summary>
    Public Function GET_MEMBER_GROUP_CODE(ByVal szMemberCode As String) As String
        If (Me.DataSource = SearchDataSource.ArchiveFile) Then Return m_Archive.GET_MEMBER_GROUP_CODE(szMemberCode)
        Dim member As CMemberCode
        For Each member In m_MEMBER_CODES
            If (szMemberCode = member.m_szMemberCode) Then
                Return member.m_szGroupCode
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' On a match the id goes into nMemberID and True is returned. Otherwise nMemberID is left
    ''' untouched and the result is False. Codes are compared with =, as in GET_MEMBER_GROUP_CODE.
    ''' </summary>
    Public Function GET_MEMBER_ID(ByVal szMemberCode As String, ByRef nMemberID As Integer) As Boolean
        If (Me.DataSource = SearchDataSource.ArchiveFile) Then Return m_Archive.GET_MEMBER_ID(szMemberCode, nMemberID)
        Dim member As CMemberCode
        For Each member In m_MEMBER_CODES
            If (szMemberCode = member.m_szMemberCode) Then
                nMemberID = member.m_nMemberID
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The main and long-term sources share the one list loaded at startup, and it is returned live
    ''' rather than copied. An archive source returns the archive's own list. Any other source value
    ''' throws NotImplementedException.
    ''' </summary>
    Public Function GET_MEMBER_CODES_ARRAY() As System.Collections.ArrayList
        Select Case DataSource
            Case SearchDataSource.ArchiveFile
                Return m_Archive.GET_MEMBER_CODES_ARRAY()
            Case SearchDataSource.LongTermServer
                Return m_MEMBER_CODES
            Case SearchDataSource.MainServer
                Return m_MEMBER_CODES
            Case Else
                Throw New System.NotImplementedException("Unknown data source")
        End Select
    End Function

    ''' <summary>
    ''' Fills the list from startup result 2, whose columns are member_id, code, name, description
    ''' and group_code, plus tier2 for one center. It returns True in every case, and a bad row
    ''' throws out of it.
    ''' </summary>
    Private Function LOAD_MEMBER_CODES(ByRef DT As System.Data.DataTable) As Boolean
        If (m_MEMBER_CODES.Count > 0) Then m_MEMBER_CODES.Clear()
        Dim dr As System.Data.DataRow
        For Each dr In DT.Rows
            m_MEMBER_CODES.Add(New CMemberCode(dr))
        Next
        Return True
    End Function

    Private m_COUNTIES As New System.Collections.ArrayList(256)
    ''' <summary>
    ''' Counties from startup result 4, ordered by state name and then county, each row carrying st,
    ''' co, county and state.
    ''' </summary>
    Private Function LOAD_COUNTIES(ByRef DT As System.Data.DataTable) As Boolean
        If (m_COUNTIES.Count > 0) Then m_COUNTIES.Clear()
        Dim dr As System.Data.DataRow
        For Each dr In DT.Rows
            m_COUNTIES.Add(New CCounty(dr))
        Next
        Return True
    End Function

    ''' <summary>
    ''' Two passes: first an exact case-insensitive name match, then the first county whose
    ''' upper-cased name starts with the upper-cased input. Example: "ben" with no county named Ben
    ''' returns the first county, in state-then-county order, whose name begins with BEN. An empty
    ''' string matches the first county in the second pass. Nothing throws at ToUpper when no exact
    ''' match is found.
    ''' </summary>
    Public Function GET_COUNTY(ByVal szCounty As String) As CCounty
        Dim county As CCounty
        For Each county In m_COUNTIES
            If (String.Compare(county.m_szCOUNTY, szCounty, True) = 0) Then Return county
        Next
        Dim szUpper As String = szCounty.ToUpper()
        For Each county In m_COUNTIES
            If (county.m_szCOUNTY.ToUpper().StartsWith(szUpper)) Then Return county
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Exact, case-sensitive FIPS comparison against each county's m_szFIPS. A blank code returns
    ''' an empty string, and an unknown one returns "UNKNOWN COUNTY " plus the code, for example
    ''' "UNKNOWN COUNTY 999". With bAppendState the result reads "county, state".
    ''' </summary>
    Public Function GET_COUNTY_NAME(ByVal szFIPS As String, ByVal bAppendState As Boolean) As String
        If (szFIPS.Trim().Length = 0) Then Return ""
        Dim county As CCounty
        For Each county In m_COUNTIES
            If (county.m_szFIPS = szFIPS) Then
                If bAppendState Then
                    Return String.Format("{0}, {1}", county.m_szCOUNTY, county.m_szSTATE)
                Else
                    Return county.m_szCOUNTY
                End If
            End If
        Next
        Return String.Format("UNKNOWN COUNTY {0}", szFIPS)
    End Function

    Public Function GET_COUNTIES() As System.Collections.ArrayList
        Return m_COUNTIES
    End Function

    ''' <summary>
    ''' Column definitions for the result grid, rebuilt by SET_TICKET_COLUMNS. GET_TICKET_COLUMNS
    ''' returns the live list.
    ''' </summary>
    Private m_TICKET_COLUMNS As New System.Collections.ArrayList(64)
    Public Function GET_TICKET_COLUMNS() As System.Collections.ArrayList
        Return m_TICKET_COLUMNS
    End Function

    ''' <summary>
    ''' Replaces the column list with a fixed set chosen by center name. Names are matched exactly
    ''' and case-sensitively, so any name not listed, including a lower-case spelling, gets the
    ''' default set under Case Else. Each entry gives a long caption, a short caption, the field
    ''' name, a value type and a Boolean flag that differs between centers for the same field. It
    ''' returns True in every case.
    ''' </summary>
    Public Function SET_TICKET_COLUMNS(ByVal szCenter As String) As Boolean
        m_TICKET_COLUMNS.Clear()
        Select Case (szCenter)
            ' This set shows the reference field under an excavator work-order caption and adds a
            ' map_reference column. It has no cross streets, subdivision or duration.
            Case "VUPS"
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Number", "Ticket", "ticket", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Revision", "Rev", "revision", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Type", "Type", "type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Priority", "Priority", "priority", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Category", "Category", "category", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Started Date", "Started", "started", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Completed Date", "Completed", "completed", CTicketColumn.TicketColumnType.Type_DateTime, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Excavator WO #", "Excavator WO #", "reference", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Date", "Work Date", "work_date", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Operator", "Oper", "account", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Done For", "Done For", "done_for", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Channel", "Chan", "channel", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company", "Company", "name", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company Phone", "Company Phone", "phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller", "Caller", "caller", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Type", "Caller Type", "caller_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Phone", "Caller Phone", "caller_phone", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("State", "State", "state", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("County", "County", "county", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Place", "Place", "place", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (From)", "From Addr", "st_from_address", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (To)", "To Addr", "st_to_address", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street", "Street", "street", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Latitude", "Latitude", "latitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Longitude", "Longitude", "longitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Map Reference", "MapRef", "map_reference", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Type", "Work Type", "work_type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Contact", "Contact", "contact", CTicketColumn.TicketColumnType.Type_String, False))
            ' Adds locate_by as a date, plus inside_outside, subdivision, both cross streets and
            ' duration, to the common fields.
            Case "UNCC"
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Number", "Ticket", "ticket", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Revision", "Rev", "revision", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Type", "Type", "type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Priority", "Priority", "priority", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Category", "Category", "category", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Started Date", "Started", "started", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Completed Date", "Completed", "completed", CTicketColumn.TicketColumnType.Type_DateTime, True))

                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Date", "Work Date", "work_date", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Locate By", "Locate By", "locate_by", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Operator", "Oper", "account", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Done For", "Done For", "done_for", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Channel", "Chan", "channel", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company", "Company", "name", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company Phone", "Company Phone", "phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller", "Caller", "caller", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Type", "Caller Type", "caller_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Phone", "Caller Phone", "caller_phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("State", "State", "state", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("County", "County", "county", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Place", "Place", "place", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Inside/Outside", "In/Out", "inside_outside", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Subdivision", "Subdivision", "subdivision", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (From)", "From Addr", "st_from_address", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (To)", "To Addr", "st_to_address", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street", "Street", "street", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 1", "Cross Street 1", "cross1", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 2", "Cross Street 2", "cross2", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Latitude", "Latitude", "latitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Longitude", "Longitude", "longitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Type", "Work Type", "work_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Contact", "Contact", "contact", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Duration", "Duration", "duration", CTicketColumn.TicketColumnType.Type_String, False))
            ' No started date, category or caller type here. The place field is captioned City,
            ' and st_from_address, captioned Street Address, is the only address column.
            Case "USAS"
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Number", "Ticket", "ticket", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Revision", "Rev", "revision", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Type", "Type", "type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Priority", "Priority", "priority", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Completed Date", "Completed", "completed", CTicketColumn.TicketColumnType.Type_DateTime, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Date", "Work Date", "work_date", CTicketColumn.TicketColumnType.Type_DateTime, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Operator", "Oper", "account", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Done For", "Done For", "done_for", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Channel", "Chan", "channel", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company", "Company", "name", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company Phone", "Company Phone", "phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller", "Caller", "caller", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Phone", "Caller Phone", "caller_phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("State", "State", "state", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("County", "County", "county", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("City", "City", "place", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address", "Address", "st_from_address", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street", "Street", "street", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 1", "Cross Street 1", "cross1", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 2", "Cross Street 2", "cross2", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Latitude", "Latitude", "latitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Longitude", "Longitude", "longitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Type", "Work Type", "work_type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Contact", "Contact", "contact", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Duration", "Duration", "duration", CTicketColumn.TicketColumnType.Type_String, False))
            ' The widest set, with lookup, header, lot, the taken_ fields and several yes/no
            ' columns. boring and blasting are typed as strings, while meet, emergency and
            ' dig_in_road are Type_Bit. replace_by_date appears as Update By Date and expires as
            ' Good Thru Date.
            Case "UTAH"
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Number", "Ticket", "ticket", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Revision", "Rev", "revision", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Type", "Type", "type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Priority", "Priority", "priority", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Category", "Category", "category", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Lookup", "Lookup", "lookup", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Header", "Header", "header", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Started Date", "Started", "started", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Completed Date", "Completed", "completed", CTicketColumn.TicketColumnType.Type_DateTime, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Date", "Work Date", "work_date", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Operator", "Oper", "account", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Done For", "Done For", "done_for", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Channel", "Chan", "channel", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company", "Company", "name", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company Phone", "Company Phone", "phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller", "Caller", "caller", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Type", "Caller Type", "caller_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Phone", "Caller Phone", "caller_phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("State", "State", "state", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("County", "County", "county", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Place", "Place", "place", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Subdivision", "Subdivision", "subdivision", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (From)", "From Addr", "st_from_address", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (To)", "To Addr", "st_to_address", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street", "Street", "street", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 1", "Cross Street 1", "cross1", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 2", "Cross Street 2", "cross2", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Latitude", "Latitude", "latitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Longitude", "Longitude", "longitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Type", "Work Type", "work_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Field Contact", "Field Contact", "contact", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Update By Date", "Update By", "replace_by_date", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Good Thru Date", "Good Thru", "expires", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Lot", "Lot", "lot", CTicketColumn.TicketColumnType.Type_String, False))

                m_TICKET_COLUMNS.Add(New CTicketColumn("Taken Source", "Taken Source", "taken_source", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Taken Version", "Taken Version", "taken_version", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Boring (Y/N)", "Boring", "boring", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Blasting (Y/N)", "Blasting", "blasting", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Meet (Y/N)", "Meet", "meet", CTicketColumn.TicketColumnType.Type_Bit, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Emergency (Y/N)", "EMER", "emergency", CTicketColumn.TicketColumnType.Type_Bit, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Digging In Road (Y/N)", "Dig In Rd", "dig_in_road", CTicketColumn.TicketColumnType.Type_Bit, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Location", "Location", "location", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Remarks", "Remarks", "remarks", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Comments", "Comments", "comments", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Side Of Street", "Side Of St", "side_of_st", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Side Of Lot", "Side Of Lot", "side_of_lot", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Road Excv Area", "Road Excv Area", "svc_side_of_st", CTicketColumn.TicketColumnType.Type_String, False))
            ' Both spellings of the center name share this set, which ends with four Type_Bit
            ' columns.
            Case "MISDIG", "MISSDIG"
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Number", "Ticket", "ticket", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Revision", "Rev", "revision", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Type", "Type", "type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Priority", "Priority", "priority", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Category", "Category", "category", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Started Date", "Started", "started", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Completed Date", "Completed", "completed", CTicketColumn.TicketColumnType.Type_DateTime, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Date", "Work Date", "work_date", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Operator", "Oper", "account", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Done For", "Done For", "done_for", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Channel", "Chan", "channel", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company", "Company", "name", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company Phone", "Company Phone", "phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller", "Caller", "caller", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Type", "Caller Type", "caller_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Phone", "Caller Phone", "caller_phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("State", "State", "state", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("County", "County", "county", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Place", "Place", "place", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Inside/Outside", "In/Out", "inside_outside", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Subdivision", "Subdivision", "subdivision", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (From)", "From Addr", "st_from_address", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (To)", "To Addr", "st_to_address", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street", "Street", "street", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 1", "Cross Street 1", "cross1", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 2", "Cross Street 2", "cross2", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Latitude", "Latitude", "latitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Longitude", "Longitude", "longitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Type", "Work Type", "work_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Contact", "Contact", "contact", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Boring (Yes/No)", "Boring", "boring", CTicketColumn.TicketColumnType.Type_Bit, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("On-Going Job (Yes/No)", "On-Going", "on_going_job", CTicketColumn.TicketColumnType.Type_Bit, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("In/Near RR Easement (Yes/No)", "RR", "rr", CTicketColumn.TicketColumnType.Type_Bit, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Meet (Yes/No)", "Meet", "meet", CTicketColumn.TicketColumnType.Type_Bit, False))
            ' Adds expires, best_time captioned Callback, email and an intersection Type_Bit
            ' column. Only the first cross street is shown.
            Case "JULIE"
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Number", "Ticket", "ticket", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Revision", "Rev", "revision", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Type", "Type", "type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Priority", "Priority", "priority", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Category", "Category", "category", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Lookup", "Lookup", "lookup", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Header", "Header", "header", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Started Date", "Started", "started", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Completed Date", "Completed", "completed", CTicketColumn.TicketColumnType.Type_DateTime, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Date", "Work Date", "work_date", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Expires Date", "Expires", "expires", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Operator", "Oper", "account", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Done For", "Done For", "done_for", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Channel", "Chan", "channel", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company", "Company", "name", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company Phone", "Company Phone", "phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller", "Caller", "caller", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Type", "Caller Type", "caller_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Phone", "Caller Phone", "caller_phone", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Callback", "Callback", "best_time", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("E-Mail", "E-Mail", "email", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("State", "State", "state", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("County", "County", "county", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Place", "Place", "place", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Subdivision", "Subdivision", "subdivision", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (From)", "From Addr", "st_from_address", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (To)", "To Addr", "st_to_address", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street", "Street", "street", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Intersection (1/4?)", "1/4?", "intersection", CTicketColumn.TicketColumnType.Type_Bit, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 1", "Cross Street 1", "cross1", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Latitude", "Latitude", "latitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Longitude", "Longitude", "longitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Type", "Work Type", "work_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Contact", "Contact", "contact", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Duration", "Duration", "duration", CTicketColumn.TicketColumnType.Type_String, False))
            ' Two spellings share this set. Its Update By Date column reads update_by, while
            ' another set shows replace_by_date under the same caption. It also adds a uob column.
            Case "NCOC", "NCOCC"
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Number", "Ticket", "ticket", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Revision", "Rev", "revision", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Type", "Type", "type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Priority", "Priority", "priority", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Category", "Category", "category", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Header", "Header", "header", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Taken Source", "Taken Source", "taken_source", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Taken Version", "Taken Version", "taken_version", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Started Date", "Started", "started", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Completed Date", "Completed", "completed", CTicketColumn.TicketColumnType.Type_DateTime, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Date", "Work Date", "work_date", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Good Thru Date", "Good Thru", "expires", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Update By Date", "Update By", "update_by", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Operator", "Oper", "account", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Channel", "Chan", "channel", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Done For", "Done For", "done_for", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company", "Company", "name", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company Phone", "Company Phone", "phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller", "Caller", "caller", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Type", "Caller Type", "caller_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Phone", "Caller Phone", "caller_phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("State", "State", "state", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("County", "County", "county", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Place", "Place", "place", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Subdivision", "Subdivision", "subdivision", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (From)", "From Addr", "st_from_address", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (To)", "To Addr", "st_to_address", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street", "Street", "street", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 1", "Cross Street 1", "cross1", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 2", "Cross Street 2", "cross2", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Latitude", "Latitude", "latitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Longitude", "Longitude", "longitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("U/O/B Underground/Overhead/Both", "U/O/B", "uob", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Type", "Work Type", "work_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Contact", "Contact", "contact", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Duration", "Duration", "duration", CTicketColumn.TicketColumnType.Type_String, False))
            ' Adds start_by and has no duration column. Priority carries True here, while every
            ' other set passes False for it.
            Case "OUPS"
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Number", "Ticket", "ticket", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Revision", "Rev", "revision", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Type", "Type", "type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Priority", "Priority", "priority", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Category", "Category", "category", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Started Date", "Started", "started", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Completed Date", "Completed", "completed", CTicketColumn.TicketColumnType.Type_DateTime, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Start By Date", "Start By Date", "start_by", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Date", "Work Date", "work_date", CTicketColumn.TicketColumnType.Type_DateTime, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Operator", "Oper", "account", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Done For", "Done For", "done_for", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Channel", "Chan", "channel", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company", "Company", "name", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company Phone", "Company Phone", "phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller", "Caller", "caller", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Type", "Caller Type", "caller_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Phone", "Caller Phone", "caller_phone", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("State", "State", "state", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("County", "County", "county", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Place", "Place", "place", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Subdivision", "Subdivision", "subdivision", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (From)", "From Addr", "st_from_address", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (To)", "To Addr", "st_to_address", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street", "Street", "street", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 1", "Cross Street 1", "cross1", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Cross Street 2", "Cross Street 2", "cross2", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Latitude", "Latitude", "latitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Longitude", "Longitude", "longitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Type", "Work Type", "work_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Contact", "Contact", "contact", CTicketColumn.TicketColumnType.Type_String, False))
            ' Used for any center name not listed above, including an empty one.
            Case Else 'GO-DEFAULT
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Number", "Ticket", "ticket", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Revision", "Rev", "revision", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Type", "Type", "type", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Priority", "Priority", "priority", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Ticket Category", "Category", "category", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Started Date", "Started", "started", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Completed Date", "Completed", "completed", CTicketColumn.TicketColumnType.Type_DateTime, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Date", "Work Date", "work_date", CTicketColumn.TicketColumnType.Type_DateTime, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Operator", "Oper", "account", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Done For", "Done For", "done_for", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Channel", "Chan", "channel", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company", "Company", "name", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Company Phone", "Company Phone", "phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller", "Caller", "caller", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Type", "Caller Type", "caller_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Caller Phone", "Caller Phone", "caller_phone", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("State", "State", "state", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("County", "County", "county", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Place", "Place", "place", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (From)", "From Addr", "st_from_address", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street Address (To)", "To Addr", "st_to_address", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Street", "Street", "street", CTicketColumn.TicketColumnType.Type_String, True))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Latitude", "Latitude", "latitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Longitude", "Longitude", "longitude", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Work Type", "Work Type", "work_type", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Contact", "Contact", "contact", CTicketColumn.TicketColumnType.Type_String, False))
                m_TICKET_COLUMNS.Add(New CTicketColumn("Duration", "Duration", "duration", CTicketColumn.TicketColumnType.Type_String, False))
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Ticket types from startup result 5 in abbrev order; GetTicketTypeDescription searches this
    ''' list.
    ''' </summary>
    Private m_TICKET_TYPES As New System.Collections.ArrayList(16)
    Private Function LOAD_TICKET_TYPES(ByRef DT As System.Data.DataTable) As Boolean
        If (m_TICKET_TYPES.Count > 0) Then m_TICKET_TYPES.Clear()
        Dim dr As System.Data.DataRow
        For Each dr In DT.Rows
            m_TICKET_TYPES.Add(New CTicketType(dr))
        Next
        Return True
    End Function

    Public Function GET_TICKET_TYPES() As System.Collections.ArrayList
        Return m_TICKET_TYPES
    End Function

    ''' <summary>
    ''' Lookup abbreviations from startup result 14, filled by LOAD_STARTUP_DATA, which skips NULL
    ''' values.
    ''' </summary>
    Private m_TICKET_LOOKUPS As New System.Collections.ArrayList(8)
    Public Function GET_TICKET_LOOKUPS() As System.Collections.ArrayList
        Return m_TICKET_LOOKUPS
    End Function

    Private m_TICKET_CATEGORIES As New System.Collections.ArrayList(16)
    Private Function LOAD_TICKET_CATEGORIES(ByRef DT As System.Data.DataTable) As Boolean
        If (m_TICKET_CATEGORIES.Count > 0) Then m_TICKET_CATEGORIES.Clear()
        Dim dr As System.Data.DataRow
        For Each dr In DT.Rows
            m_TICKET_CATEGORIES.Add(New CTicketCategory(dr))
        Next
        Return True
    End Function

    Public Function GET_TICKET_CATEGORIES() As System.Collections.ArrayList
        Return m_TICKET_CATEGORIES
    End Function

    Private m_TICKET_PRIORITIES As New System.Collections.ArrayList(16)
    Private Function LOAD_TICKET_PRIORITIES(ByRef DT As System.Data.DataTable) As Boolean
        If (m_TICKET_PRIORITIES.Count > 0) Then m_TICKET_PRIORITIES.Clear()
        Dim dr As System.Data.DataRow
        For Each dr In DT.Rows
            m_TICKET_PRIORITIES.Add(New CTicketPriority(dr))
        Next
        Return True
    End Function

    Public Function GET_TICKET_PRIORITIES() As System.Collections.ArrayList
        Return m_TICKET_PRIORITIES
    End Function

    Private m_USER_CHANNELS As New System.Collections.ArrayList(32)
    ''' <summary>
    ''' Reads the channel column as String. The startup query already excludes NULL, empty and
    ''' single-space channels, so each row converts.
    ''' </summary>
    Private Function LOAD_USER_CHANNELS(ByRef DT As System.Data.DataTable) As Boolean
        If (m_USER_CHANNELS.Count > 0) Then m_USER_CHANNELS.Clear()
        Dim dr As System.Data.DataRow
        For Each dr In DT.Rows
            m_USER_CHANNELS.Add(CType(dr.Item("channel"), String))
        Next
        Return True
    End Function

    Public Function GET_USER_CHANNELS() As System.Collections.ArrayList
        Return m_USER_CHANNELS
    End Function

    Private m_USER_OPERATORS As New System.Collections.ArrayList(128)
    ''' <summary>
    ''' Stores the account names from startup result 9 for IsOperator; those rows come from a
    ''' center-specific query.
    ''' </summary>
    Private Function LOAD_USER_OPERATORS(ByRef DT As System.Data.DataTable) As Boolean
        If (m_USER_OPERATORS.Count > 0) Then m_USER_OPERATORS.Clear()
        Dim dr As System.Data.DataRow
        For Each dr In DT.Rows
            m_USER_OPERATORS.Add(CStr(dr.Item("account")))
        Next
        Return True
    End Function

    Public Function GET_USER_OPERATORS() As System.Collections.ArrayList
        Return m_USER_OPERATORS
    End Function

    Private m_CALLER_TYPES As New System.Collections.ArrayList(16)
    Private Function LOAD_CALLER_TYPES(ByRef DT As System.Data.DataTable) As Boolean
        If (m_CALLER_TYPES.Count > 0) Then m_CALLER_TYPES.Clear()
        Dim dr As System.Data.DataRow
        For Each dr In DT.Rows
            m_CALLER_TYPES.Add(New CCallerType(dr))
        Next
        Return True
    End Function

    Public Function GET_CALLER_TYPES() As System.Collections.ArrayList
        Return m_CALLER_TYPES
    End Function

    Private m_TICKET_TABLES As New System.Collections.ArrayList(16)
    ''' <summary>
    ''' Table names from startup result 11, taken from sysobjects types U and S (user and system
    ''' tables). HAVE_TICKET_TABLE checks them for the main source.
    ''' </summary>
    Private Function LOAD_TICKET_TABLES(ByRef DT As System.Data.DataTable) As Boolean
        If (m_TICKET_TABLES.Count > 0) Then m_TICKET_TABLES.Clear()
        Dim dr As System.Data.DataRow
        For Each dr In DT.Rows
            m_TICKET_TABLES.Add(CStr(dr.Item("name")))
        Next
        Return True
    End Function

    Private m_DB_INDEXES As New System.Collections.ArrayList(32)
    ''' <summary>
    ''' Stores the "table.index" strings from startup result 12, which the server builds from
    ''' OBJECT_NAME and the index name. Unlike the other loaders it is Public.
    ''' </summary>
    Public Function LOAD_DB_INDEXES(ByRef DT As System.Data.DataTable) As Boolean
        If (m_DB_INDEXES.Count > 0) Then m_DB_INDEXES.Clear()
        Dim dr As System.Data.DataRow
        For Each dr In DT.Rows
            m_DB_INDEXES.Add(CStr(dr.Item("index_name")))
        Next
        Return True
    End Function

    ''' <summary>
    ''' Checks the composite "table.index" against the current source. For the main source, any
    ''' case-insensitive match in m_DB_INDEXES is enough. For the long-term source the index must
    ''' exist as "[db]..table.index" in every yearly database, so with databases for 2019 and 2020
    ''' and the index only in 2020 the answer is False; an empty database list gives True. For an
    ''' archive source the archive decides.
    ''' </summary>
    Public Function HAVE_DB_INDEX(ByVal szTableName As String, ByVal szIndexName As String) As Boolean
        Dim szComposite As String = szTableName + "." + szIndexName
        Select Case (Me.DataSource)
            Case SearchDataSource.MainServer
                Dim szIndex As String
                For Each szIndex In m_DB_INDEXES
                    If (String.Compare(szIndex, szComposite, True) = 0) Then
                        Return True
                    End If
                Next
            Case SearchDataSource.LongTermServer
                Dim szLTSDB As String
                For Each szLTSDB In m_LTS_DATABASES
                    Dim szIndex As String
                    Dim bHaveIndex As Boolean = False
                    For Each szIndex In m_LTS_INDEXES
                        If (String.Compare(szIndex, String.Format("[{0}]..{1}", szLTSDB, szComposite), True) = 0) Then bHaveIndex = True
                    Next
                    If (bHaveIndex = False) Then Return False
                Next
                Return True
            Case SearchDataSource.ArchiveFile
                Return m_Archive.HaveIndex(szTableName, szIndexName)
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The main source uses a case-insensitive name match. For the long-term source, szLTSDB may be
    ''' "[db]..", "[db]", a bare name or empty. The first three forms become "[db]..table" and must
    ''' match an entry exactly, ignoring case. Empty becomes "..table" and is matched as a suffix,
    ''' so the table existing in any yearly database is enough; that suffix test is case-sensitive.
    ''' Example: szLTSDB "A_2020" with table "T" looks for "[A_2020]..T".
    ''' </summary>
    Public Function HAVE_TICKET_TABLE(ByVal szTableName As String, Optional ByVal szLTSDB As String = "") As Boolean
        Dim bLTS_Prefix As Boolean = True
        Select Case (Me.DataSource)
            Case SearchDataSource.MainServer
                Dim szTable As String
                For Each szTable In m_TICKET_TABLES
                    If (String.Compare(szTable, szTableName, True) = 0) Then
                        Return True
                    End If
                Next
            Case SearchDataSource.LongTermServer
                Dim szComposite As String
                If (szLTSDB.EndsWith("..") = True) Then
                    szComposite = String.Format("{0}{1}", szLTSDB, szTableName)
                ElseIf (szLTSDB.StartsWith("[") = True) Then
                    szComposite = String.Format("{0}..{1}", szLTSDB, szTableName)
                ElseIf (szLTSDB.Length = 0) Then
                    szComposite = String.Format("..{1}", szLTSDB, szTableName)
                    bLTS_Prefix = False
                Else
                    szComposite = String.Format("[{0}]..{1}", szLTSDB, szTableName)
                End If
                Dim szLTSTable As String
                For Each szLTSTable In m_LTS_TABLES
                    If (bLTS_Prefix = True) Then
                        If (String.Compare(szLTSTable, szComposite, True) = 0) Then Return True
                    Else
                        If (szLTSTable.EndsWith(szComposite) = True) Then Return True
                    End If
                Next
            Case SearchDataSource.ArchiveFile
                Return m_Archive.HaveTable(szTableName)
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Parses the server's settings text line by line. Blank lines, section headers and lines
    ''' starting with ; or ' are skipped, so keys from all sections share one namespace. Keys match
    ''' case-insensitively and unknown keys are ignored. Scalar keys keep their last value, and list
    ''' keys append one rule or entry per comma-separated item. Only the fields reset below start
    ''' fresh; other flags and defaults keep their values from an earlier load when their key is
    ''' absent.
    ''' </summary>
    Public Function LOAD_LANLETRA_INI(ByVal szINI As String) As Boolean
        Dim szLine As String
        m_szINI = szINI

        'We need to change all of the CR into CRLF
        If (m_szINI IsNot Nothing) AndAlso (m_szINI.IndexOf(vbCrLf) < 0) Then m_szINI = m_szINI.Replace(vbCr, vbCrLf)

        ' A null, empty or ERR-prefixed reply fails before any field is reset, so earlier settings
        ' stay in place. An ERR reply becomes the error message as it stands.
        If (szINI Is Nothing) Then
            m_szLastError = "No Data Returned From Server"
            Return False
        ElseIf (szINI.Length = 0) Then
            m_szLastError = "No Data Returned From Server"
            Return False
        ElseIf (szINI.StartsWith("ERR")) Then
            m_szLastError = szINI
            Return False
        End If
        ' Resets the server list, the required values and both rule lists, so a reload does not
        ' stack rules on top of an earlier load.
        m_LONG_TERM_SERVER.Clear()
        m_szServerName = Nothing
        m_szCenterName = Nothing
        m_nTicketLength = 10
        m_szDefaultState = Nothing
        m_szDefaultST = Nothing
        m_szCenterCompany = Nothing
        m_TICKET_SEARCH_RIGHTS.Clear()
        m_TICKET_SEARCH_LIMITS.Clear()

        ' Reads from the argument, not the CRLF-adjusted m_szINI. StringReader.ReadLine accepts
        ' CR, LF or CRLF line ends anyway.
        Dim SR As System.IO.StringReader = New System.IO.StringReader(szINI)
        szLine = SR.ReadLine()
        Do Until szLine Is Nothing
            szLine = szLine.Trim()
            If (szLine.Length = 0) Then
            ElseIf (szLine.StartsWith("[") = True) Then
            ElseIf (szLine.StartsWith(";") = True) Then
            ElseIf (szLine.StartsWith("'") = True) Then
            ElseIf (szLine.IndexOf("=") < 0) Then
            Else
                Dim szSplit() As String
                Dim szList() As String
                Dim szItem As String
                ' Splits at the first = only, so values may contain = themselves: "a = b=c" gives
                ' key "a" and value "b=c" after trimming.
                szSplit = szLine.Trim().Split("=".ToCharArray(), 2)
                If (szSplit.Length = 2) Then
                    szSplit(0) = szSplit(0).Trim()
                    szSplit(1) = szSplit(1).Trim()
                    Select Case szSplit(0).ToLower()
                        Case "name"
                            m_szServerName = szSplit(1)
                        Case "center"
                            m_szCenterName = szSplit(1)
                            ' A trailing " LTS", in any letter case, is removed when the name is
                            ' longer than four characters. So "ABCD LTS" becomes "ABCD", and the
                            ' center-specific column sets and queries pick the same case as for
                            ' "ABCD".
                            If (m_szCenterName.Length > 4) AndAlso (m_szCenterName.ToUpper().EndsWith(" LTS") = True) Then
                                m_szCenterName = m_szCenterName.Substring(0, m_szCenterName.Length - 4)
                            End If
                        Case "ticketlength"
                            If (IsNumeric(szSplit(1)) = True) Then
                                m_nTicketLength = Integer.Parse(szSplit(1))
                            End If
                        Case "defaultstate"
                            ' Upper-cased here, unlike defaultst, which is kept as given.
                            m_szDefaultState = szSplit(1).ToUpper()
                        Case "defaultst"
                            m_szDefaultST = szSplit(1)
                        Case "company"
                            m_szCenterCompany = szSplit(1)
                        Case "is_long_term_server"
                            m_bIsLongTermServer = HelperFunc.StringIsTrue(szSplit(1))
                        Case "mapping_available"
                            m_bMappingAvailable = HelperFunc.StringIsTrue(szSplit(1))
                        Case "qmgridding"
                            m_bQuickMapGridding = HelperFunc.StringIsTrue(szSplit(1))
                        Case "qmgridlets"
                            m_bQuickMapGridlets = HelperFunc.StringIsTrue(szSplit(1))
                        ' This is a comma-separated list. Items are trimmed and appended after
                        ' those from any earlier lanletra_lts line.
                        Case "lanletra_lts"
                            szItem = szSplit(1)
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_LONG_TERM_SERVER.Add(szItem.Trim())
                            Next
                        ' Each limit key splits its value on commas and adds one rule per item,
                        ' with that key's limit type, in INI order. These keys have no empty-value
                        ' guard, so an empty value still adds one rule built from an empty string.
                        Case "ticketsearch_limit_phone"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_LIMITS.Add(New TicketSearch.CTicketSearchLimit(szItem.Trim(), TicketSearch.SearchLimit.Phone))
                            Next
                        Case "ticketsearch_limit_phone_and_member"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_LIMITS.Add(New TicketSearch.CTicketSearchLimit(szItem.Trim(), TicketSearch.SearchLimit.PhoneAndMember))
                            Next
                        Case "ticketsearch_limit_phone_or_member"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_LIMITS.Add(New TicketSearch.CTicketSearchLimit(szItem.Trim(), TicketSearch.SearchLimit.PhoneOrMember))
                            Next
                        Case "ticketsearch_limit_member"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_LIMITS.Add(New TicketSearch.CTicketSearchLimit(szItem.Trim(), TicketSearch.SearchLimit.Member))
                            Next
                        Case "ticketsearch_limit_nolimit"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_LIMITS.Add(New TicketSearch.CTicketSearchLimit(szItem.Trim(), TicketSearch.SearchLimit.NoLimits))
                            Next
                        Case "ticketsearch_force_account_operator"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.ForceOperator))
                            Next
                        ' Unlike the limit keys, these four tab keys add nothing for an empty
                        ' value.
                        Case "ticketsearch_comments"
                            szItem = szSplit(1).Trim()
                            If (szItem.Length > 0) Then
                                szList = szItem.Split(","c)
                                For Each szItem In szList
                                    m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.CommentsTab))
                                Next
                            End If
                        Case "ticketsearch_verifies"
                            szItem = szSplit(1).Trim()
                            If (szItem.Length > 0) Then
                                szList = szItem.Split(","c)
                                For Each szItem In szList
                                    m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.VerifiesTab))
                                Next
                            End If
                        Case "ticketsearch_members"
                            szItem = szSplit(1).Trim()
                            If (szItem.Length > 0) Then
                                szList = szItem.Split(","c)
                                For Each szItem In szList
                                    m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.MembersTab))
                                Next
                            End If
                        Case "ticketsearch_polygon"
                            szItem = szSplit(1).Trim()
                            If (szItem.Length > 0) Then
                                szList = szItem.Split(","c)
                                For Each szItem In szList
                                    m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.PolygonTab))
                                Next
                            End If
                        Case "ticketsearch_member_data_view"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.MemberMapDataView))
                            Next
                        Case "ticketsearch_member_data_view_by_mbr_access"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.MemberMapDataViewByMemberAccess))
                            Next
                        Case "ticketsearch_datasource_enabled"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.DataSourceEnabled))
                            Next
                        Case "ticketsearch_voicerecording"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.VoiceRecording))
                            Next
                        Case "voicerecording"
                            szItem = szSplit(1).Trim()
                            ' Spaces are removed anywhere in the value before splitting, so "a, b
                            ' ,c" gives the three entries a, b and c.
                            m_VoiceRecordingServers = szItem.Replace(" ", "").Split(",".ToCharArray())
                        Case "ticketsearch_lts_lanletra_limit"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.LTSLanletraTicketsOnlyLimit))
                            Next
                        Case "ticketsearch_memberaccess_nocheck"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.MemberAccessNoCheck))
                            Next
                        ' Integer.Parse is not guarded here, so a non-numeric value throws out
                        ' of LOAD_LANLETRA_INI.
                        Case "ticketsearch_maxdays_default"
                            m_nMaxSearchDaysDefault = Integer.Parse(szSplit(1))
                        Case "ticketsearch_maxdays"
                            szItem = szSplit(1).Trim()
                            szList = szItem.Split(","c)
                            For Each szItem In szList
                                m_TICKET_SEARCH_RIGHTS.Add(New TicketSearch.CTicketSearchRights(szItem.Trim(), TicketSearch.SearchRights.MaxSearchDays))
                            Next
                        Case "ticketsearch_lts_at_startup"
                            m_bSwitchToLTSAtStartup = HelperFunc.StringIsTrue(szSplit(1))
                        Case "ticketsearch_ticket_response_searching"
                            m_bTicketResponseSearching = HelperFunc.StringIsTrue(szSplit(1))
                        Case "ticketsearch_member_deliver_flag"
                            m_bMemberDeliverFlag = HelperFunc.StringIsTrue(szSplit(1))
                        Case "ticketsearch_no_require_member_show_bit"
                            m_bNoRequireMemberShowBit = HelperFunc.StringIsTrue(szSplit(1))
                        Case "ticketsearch_allow_phone_or_company"
                            m_bPhoneOrCompany = HelperFunc.StringIsTrue(szSplit(1))
                        Case "ticketsearch_lts_email_cache"
                            m_szLTSEmailCacheFilename = szSplit(1)
                        Case "vgin_url"
                            m_szVginUrl = szSplit(1)
                        Case "deliveries"
                            m_szDeliveries = szSplit(1)
                            ' IndexOf > 0 keeps only the part before the first comma, so "x,y"
                            ' becomes "x", while a value starting with a comma is kept whole.
                            If (m_szDeliveries.IndexOf(",") > 0) Then
                                m_szDeliveries = m_szDeliveries.Substring(0, m_szDeliveries.IndexOf(","))
                            End If
                    End Select
                End If
            End If
            szLine = SR.ReadLine()
        Loop
        SR.Close()

        ' Required keys are checked only after the whole text is parsed, so on failure the rule
        ' lists and other fields already hold the new values.
        If (m_szServerName Is Nothing) Then
            m_szLastError = "Unspecified Data (INI/1)"
            Return False
        ElseIf (m_szCenterName Is Nothing) Then
            m_szLastError = "Unspecified Data (INI/2)"
            Return False
        ElseIf (m_szDefaultState Is Nothing) Then
            m_szLastError = "Unspecified Data (INI/3)"
            Return False
        ElseIf (m_szDefaultST Is Nothing) Then
            m_szLastError = "Unspecified Data (INI/4)"
            Return False
        ElseIf (m_szCenterCompany Is Nothing) Then
            m_szLastError = "Unspecified Data (INI/5)"
            Return False
        End If
        If (m_bSwitchToLTSAtStartup = True) AndAlso (m_LONG_TERM_SERVER.Count = 0) Then
            m_bSwitchToLTSAtStartup = False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds one batch of fifteen statements whose result sets LOAD_STARTUP_DATA reads by position
    ''' 0 to 14, so no statement may be added, removed or reordered without changing both. The
    ''' account from the main connection goes into the first two statements with single quotes
    ''' doubled. m_bIsLongTermServer and m_szCenterName, both from the INI load, select the
    ''' variants.
    ''' </summary>
    Public Function GET_STARTUP_SQL() As String
        Dim sb As New System.Text.StringBuilder(2048)
        Dim szAccount As String = Me.ServerUsername
        If (szAccount IsNot Nothing) Then szAccount = szAccount.Replace("'", "''")
        sb.AppendFormat("SELECT * FROM [Users] WHERE [account]='{1}';{0}", vbCrLf, szAccount)
        sb.AppendFormat("SELECT DISTINCT [member_id] FROM [User_Members] WHERE [account]='{1}';{0}", vbCrLf, szAccount)
        If (m_bIsLongTermServer = True) Then
            ' Placeholder that keeps the member list at position 2 and every later result at its
            ' index; LOAD_STARTUP_DATA skips position 2 when this flag is set.
            sb.AppendFormat("SELECT 1;{0}", vbCrLf)
        Else
            Select Case (m_szCenterName)
                Case "OUPS"
                    ' One center's member query also returns tier2; the others select the five
                    ' common columns.
                    sb.AppendFormat("SELECT [member_id], [code], [name], [description], [group_code], [tier2] FROM [Members] ORDER BY [code];{0}", vbCrLf)
                Case Else
                    sb.AppendFormat("SELECT [member_id], [code], [name], [description], [group_code] FROM [Members] ORDER BY [code];{0}", vbCrLf)
            End Select
        End If
        sb.AppendFormat("SELECT * FROM [States] ORDER BY [state];{0}", vbCrLf)
        sb.AppendFormat("SELECT C.[st], C.[co], C.[county], S.[state] FROM [Counties] C, [States] S WHERE S.[st] = C.[st] ORDER BY S.[state], C.[county];{0}", vbCrLf)
        sb.AppendFormat("SELECT * FROM [Ticket_Types] ORDER BY [abbrev];{0}", vbCrLf)
        sb.AppendFormat("SELECT * FROM [Ticket_Categories] ORDER BY [abbrev];{0}", vbCrLf)
        sb.AppendFormat("SELECT * FROM [Ticket_Priorities] ORDER BY [abbrev];{0}", vbCrLf)
        sb.AppendFormat("SELECT DISTINCT [channel] FROM [Users] WHERE ([channel] is not NULL) AND (DATALENGTH([channel]) > 0) AND [channel] <> ' ' ORDER BY [channel];{0}", vbCrLf)
        ' Position 9 lists operator accounts. Which ingroup values count differs by center: one
        ' adds administrators and another adds the literal sgroup.
        Select Case m_szCenterName
            Case "OUPS"
                sb.AppendFormat("SELECT [account] FROM [Users] WHERE [ingroup] LIKE '%Operator%' OR [ingroup] LIKE '%Administrator%' ORDER BY [account];{0}", vbCrLf)
            Case "MISSDIG", "MISDIG"
                sb.AppendFormat("SELECT [account] FROM [Users] WHERE [ingroup] LIKE '%Operator%' OR [ingroup]='sgroup' ORDER BY [account];{0}", vbCrLf)
            Case Else
                sb.AppendFormat("SELECT [account] FROM [Users] WHERE [ingroup] LIKE '%Operator%' ORDER BY [account];{0}", vbCrLf)
        End Select
        sb.AppendFormat("SELECT * FROM [Caller_Types] ORDER BY [abbrev];{0}", vbCrLf)
        ' Position 11: user and system table names, for HAVE_TICKET_TABLE.
        sb.AppendFormat("SELECT [name] FROM [sysobjects] WHERE [type] IN ('U', 'S');{0}", vbCrLf)
        ' Position 12: "table.index" pairs for non-system tables, limited to indexes whose used
        ' value is nonzero, for HAVE_DB_INDEX.
        sb.Append("SELECT DISTINCT OBJECT_NAME(i.id) + '.' + i.name AS index_name")
        sb.Append(" FROM sysindexes AS i INNER JOIN sysindexkeys AS ic ON i.id = ic.id AND i.indid = ic.indid AND i.used <> 0")
        sb.Append(" WHERE OBJECTPROPERTY(i.id, N'IsSystemTable')=0 ORDER BY [index_name];")
        ' Positions 13 and 14: the earliest completed date, which feeds MaxSearchDays, and the
        ' lookup abbreviations.
        sb.Append("SELECT MIN([completed]) FROM [Tickets];")
        sb.Append("SELECT [abbrev] FROM [Ticket_Lookups] ORDER BY [abbrev];")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Response types keyed by abbreviation, alongside the same objects in load order in
    ''' m_RESPONSE_TYPES. TicketResponseSearchingEnabled needs at least one entry.
    ''' </summary>
    Public m_RESPONSE_TYPES_HASH As New System.Collections.Hashtable(16)
    Public m_RESPONSE_TYPES As New System.Collections.ArrayList(16)
    ''' <summary>
    ''' Both collections are cleared before validation, so a rejected DataSet leaves them empty. The
    ''' DataSet must hold exactly one table. Hashtable.Add throws on a duplicate abbreviation,
    ''' leaving the collections with the rows read up to that point.
    ''' </summary>
    Public Function LOAD_RESPONSE_TYPES(ByRef DS As System.Data.DataSet) As Boolean
        m_RESPONSE_TYPES.Clear()
        m_RESPONSE_TYPES_HASH.Clear()
        If (HelperFunc.IsValidDataSet(DS) = False) Then Return False
        If (DS.Tables.Count <> 1) Then Return False
        Dim dr As System.Data.DataRow
        Dim rt As CResponseType
        For Each dr In DS.Tables(0).Rows
            rt = New CResponseType(dr)
            m_RESPONSE_TYPES_HASH.Add(rt.m_szAbbrev, rt)
            m_RESPONSE_TYPES.Add(rt)
        Next
        Return True
    End Function

    ''' <summary>
    ''' This expects the 15 result sets from GET_STARTUP_SQL in that order. LOAD_LANLETRA_INI must
    ''' have run first, because the member check uses the INI limit rules and the column set
    ''' uses the center name.
    ''' </summary>
    Public Function LOAD_STARTUP_DATA(ByRef DS As System.Data.DataSet) As Boolean
        ' Both checks run before any state changes, so a wrong result count leaves the previous
        ' user values and lists untouched.
        If (HelperFunc.IsValidDataSet(DS) = False) Then
            m_szLastError = "Startup Data Request Failed"
            Return False
        ElseIf (DS.Tables.Count <> 15) Then
            m_szLastError = "Incomplete startup data"
            Return False
        End If
        Dim dr As System.Data.DataRow
        Dim DT As System.Data.DataTable = DS.Tables(0)
        ' Exactly one Users row is required; zero or several rows fail with DT-00. The four
        ' columns are cast straight to String, so a NULL in any of them throws out of this
        ' function.
        If (DT.Rows.Count = 1) Then
            dr = DS.Tables(0).Rows(0)
            Me.m_szUserChannel = CType(dr.Item("channel"), String)
            Me.m_szUserIngroup = CType(dr.Item("ingroup"), String)
            Me.m_szUserPhone = CType(dr.Item("phone"), String)
            Me.m_szUserCompany = CType(dr.Item("company"), String)
            If (m_szUserChannel.Length = 0) Then m_szUserChannel = "000"
        Else
            m_szLastError = "Invalid Startup Data [DT-00]"
            Return False
        End If

        DT = DS.Tables(1)
        ' The member list and the full-access flag are reset before result 1 is read, so a reload
        ' starts fresh.
        Me.m_USER_MEMBERS.Clear()
        Me.m_bMemberAccess_FULL = False
        If (DT.Rows.Count > 0) Then
            For Each dr In DT.Rows
                Dim nMemberID As Integer = CType(dr.Item("member_id"), Integer)
                ' A -1 id means access to every member: the list is emptied and the full-access
                ' flag set. Ids after it are not read, and ids read before it are dropped.
                If (nMemberID = -1) Then
                    Me.m_USER_MEMBERS.Clear()
                    Me.m_bMemberAccess_FULL = True
                    Exit For
                End If
                Me.m_USER_MEMBERS.Add(nMemberID)
            Next
        ElseIf (Me.UserSearchLimit_ACTUAL = SearchLimit.Member) And (Me.MemberAccessCheck = True) Then
            m_szLastError = "This account does not have access to any members."
            Return False
        End If
        ' Rebuilt from the list just read. A full-access user ends up with an empty string, which
        ' UserSearchLimit_EFFECTIVE treats the same as having no members.
        If (Me.m_USER_MEMBERS.Count > 0) Then
            m_szUserMembers = HelperFunc.BuildCommaSeparatedStringFromArrayList(m_USER_MEMBERS)
        Else
            m_szUserMembers = ""
        End If
        ' A long-term server returns only the SELECT 1 placeholder at position 2, so member codes
        ' are loaded only from a main server.
        If (m_bIsLongTermServer = False) Then
            DT = DS.Tables(2)
            If (LOAD_MEMBER_CODES(DT) = False) Then
                m_szLastError = "Invalid Startup Data [DT-02,Members]"
                Return False
            End If
        End If

        ' Results 3 to 12 go through their loaders in order. The first failure stops the load with
        ' a DT- code naming the position, and lists loaded before it have already been replaced.
        DT = DS.Tables(3)
        If (LOAD_STATES(DT) = False) Then
            m_szLastError = "Invalid Startup Data [DT-03,States]"
            Return False
        End If
        DT = DS.Tables(4)
        If (LOAD_COUNTIES(DT) = False) Then
            m_szLastError = "Invalid Startup Data [DT-04,Counties]"
            Return False
        End If
        DT = DS.Tables(5)
        If (LOAD_TICKET_TYPES(DT) = False) Then
            m_szLastError = "Invalid Startup Data [DT-05,Ticket_Types]"
            Return False
        End If
        DT = DS.Tables(6)
        If (LOAD_TICKET_CATEGORIES(DT) = False) Then
            m_szLastError = "Invalid Startup Data [DT-06,Ticket_Categories]"
            Return False
        End If
        DT = DS.Tables(7)
        If (LOAD_TICKET_PRIORITIES(DT) = False) Then
            m_szLastError = "Invalid Startup Data [DT-07,Ticket_Priorities]"
            Return False
        End If
        DT = DS.Tables(8)
        If (LOAD_USER_CHANNELS(DT) = False) Then
            m_szLastError = "Invalid Startup Data [DT-08,User_Channels]"
            Return False
        End If
        DT = DS.Tables(9)
        If (LOAD_USER_OPERATORS(DT) = False) Then
            m_szLastError = "Invalid Startup Data [DT-09,User_Oper]"
            Return False
        End If
        DT = DS.Tables(10)
        If (LOAD_CALLER_TYPES(DT) = False) Then
            m_szLastError = "Invalid Startup Data [DT-10,Caller_Types]"
            Return False
        End If
        DT = DS.Tables(11)
        If (LOAD_TICKET_TABLES(DT) = False) Then
            m_szLastError = "Invalid Startup Data [DT-11,Tables]"
            Return False
        End If
        DT = DS.Tables(12)
        If (LOAD_DB_INDEXES(DT) = False) Then
            m_szLastError = "Invalid Startup Data [DT-12,Indexes]"
            Return False
        End If
        DT = DS.Tables(13)
        ' The earliest completed date is kept only when there is one row with a non-NULL value. A
        ' table with no tickets leaves the previous value, which is MinValue on a first load.
        If (DT.Rows.Count = 1) Then
            dr = DT.Rows(0)
            If (IsDBNull(dr.Item(0)) = False) Then
                Me.m_dtMinTicketsCompletedDate = CType(dr.Item(0), Date)
            End If
        End If

        DT = DS.Tables(14)
        ' NULL abbreviations are skipped and the rest are appended to m_TICKET_LOOKUPS.
        For Each dr In DT.Rows
            If (IsDBNull(dr.Item("abbrev")) = False) Then
                Me.m_TICKET_LOOKUPS.Add(CStr(dr.Item("abbrev")))
            End If
        Next

        ' Columns are chosen last, from the center name of the INI load. The return value is not
        ' checked, since SET_TICKET_COLUMNS returns True in every case.
        SET_TICKET_COLUMNS(m_szCenterName)
        Return True
    End Function

    ''' <summary>
    ''' Resolves this machine's host name and appends the text form of each address it reports to
    ''' m_LOCAL_IP. Any resolution error is swallowed, and addresses added before it stay in the
    ''' list.
    ''' </summary>
    Public Function GetLocalIPAddresses() As Boolean
        Dim ip As System.Net.IPAddress
        Dim iphost As System.Net.IPHostEntry = Nothing
        Try
            iphost = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName())
            For Each ip In iphost.AddressList
                m_LOCAL_IP.Add(ip.ToString())
            Next
        Catch ex As Exception
        End Try
    End Function

End Class
