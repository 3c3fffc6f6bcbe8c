' Turns database rows into plain objects for the client, and parses search-rights and search-limit
' setting strings into objects that match an ingroup and a channel. Each row class reads fixed
' column names from a DataRow. NULL becomes an empty string, Date.MinValue, False or 0, and a
' missing column makes the DataRow indexer throw. The two setting classes parse text of the form
' "ingroup#channel", where "*" means any value. They throw System.Exception when the text is
' malformed, and their Matches methods compare names without regard to case.
Option Strict On

'=============================================================================
' CLASS:    CTicketVerifiesV1
' PURPOSE:  Layer on top of the ticket_verifies table so that this information can be retrieved for the client
'           
Public Class CTicketVerifiesV1

	Public m_id As Integer = 0
	''' <summary>
	''' Date.MinValue stands for a NULL verified column, so callers must compare against it to tell
	''' that no date was stored.
	''' </summary>
	Public m_verified As Date = Date.MinValue
	''' <summary>
	''' Empty string stands for NULL in the text fields, so a NULL value and a stored empty string
	''' look the same after loading.
	''' </summary>
	Public m_ticket As String = String.Empty
	Public m_revision As String = String.Empty
	Public m_account As String = String.Empty
	Public m_type As Boolean = False

	Public Sub New()
	End Sub

	Public Sub New(ByRef DR As System.Data.DataRow)
		Me.LoadFrom(DR)
	End Sub

	''' <summary>
	''' Every field is overwritten, so an existing instance can be reloaded from another row without
	''' leftover values.
	''' </summary>
	Public Sub LoadFrom(ByRef DR As System.Data.DataRow)
		' id is read without a DBNull check, so the row must carry a non-null id or CInt throws
		' InvalidCastException.
		m_id = CInt(DR("id"))
		If (IsDBNull(DR("verified")) = True) Then
			m_verified = Date.MinValue
		Else
			m_verified = CDate(DR("verified"))
		End If

		If (IsDBNull(DR("ticket")) = True) Then
			m_ticket = String.Empty
		Else
			m_ticket = CStr(DR("ticket"))
		End If

		If (IsDBNull(DR("revision")) = True) Then
			m_revision = String.Empty
		Else
			m_revision = CStr(DR("revision"))
		End If

		If (IsDBNull(DR("account")) = True) Then
			m_account = String.Empty
		Else
			m_account = CStr(DR("account"))
		End If

		If (IsDBNull(DR("type")) = True) Then
			m_type = False
		Else
			' CBool accepts a Boolean or a numeric column value, and any nonzero number gives
			' True.
			m_type = CBool(DR("type"))
		End If
	End Sub

End Class

'=============================================================================
' CLASS:    CTicketVerifiesV2
' PURPOSE:  Layer on top of the ticket_verifies_v2 table so that this information can be retrieved for the client 
'           
Public Class CTicketVerifiesV2

	Public m_id					As Integer = 0
	Public m_ticket				As String = String.Empty
	Public m_revision			As String = String.Empty
	Public m_completed			As Date = Date.MinValue
	Public m_account			As String = String.Empty
	Public m_taken_source		As String = String.Empty
	Public m_taken_version		As String = String.Empty
	''' <summary>
	''' m_completed and m_verified keep Date.MinValue when their columns are NULL.
	''' </summary>
	Public m_verified			As Date = Date.MinValue
	Public m_verified_by		As String = String.Empty
	Public m_verified_type		As String = String.Empty
	Public m_verified_comments	As String = String.Empty

	Public Sub New()
	End Sub

	Public Sub New(ByRef DR As System.Data.DataRow)
		Me.LoadFrom(DR)
	End Sub

	''' <summary>
	''' Unlike CTicketVerifiesV1, a NULL id is also tolerated here and loads as 0.
	''' </summary>
	Public Sub LoadFrom(ByRef DR As System.Data.DataRow)

		If (IsDBNull(DR("id")) = True) Then
			m_id = 0
		Else
			m_id = CInt(DR("id"))
		End If

		If (IsDBNull(DR("ticket")) = True) Then
			m_ticket = String.Empty
		Else
			m_ticket = CStr(DR("ticket"))
		End If

		If (IsDBNull(DR("revision")) = True) Then
			m_revision = String.Empty
		Else
			m_revision = CStr(DR("revision"))
		End If

		If (IsDBNull(DR("completed")) = True) Then
			m_completed = Date.MinValue
		Else
			m_completed = CDate(DR("completed"))
		End If

		If (IsDBNull(DR("account")) = True) Then
			m_account = String.Empty
		Else
			m_account = CStr(DR("account"))
		End If

		If (IsDBNull(DR("taken_source")) = True) Then
			m_taken_source = String.Empty
		Else
			m_taken_source = CStr(DR("taken_source"))
		End If

		If (IsDBNull(DR("taken_version")) = True) Then
			m_taken_version = String.Empty
		Else
			m_taken_version = CStr(DR("taken_version"))
		End If

		If (IsDBNull(DR("verified")) = True) Then
			m_verified = Date.MinValue
		Else
			m_verified = CDate(DR("verified"))
		End If

		If (IsDBNull(DR("verified_by")) = True) Then
			m_verified_by = String.Empty
		Else
			m_verified_by = CStr(DR("verified_by"))
		End If

		If (IsDBNull(DR("verified_type")) = True) Then
			m_verified_type = String.Empty
		Else
			m_verified_type = CStr(DR("verified_type"))
		End If

		If (IsDBNull(DR("verified_comments")) = True) Then
			m_verified_comments = String.Empty
		Else
			m_verified_comments = CStr(DR("verified_comments"))
		End If
	End Sub

End Class


'=============================================================================
' CLASS:    CTicketPriority
' PURPOSE:  Layer on top of the ticket_priority table so that this information can be retrieved for the client
'           
Public Class CTicketPriority
	Public m_nID As Integer
	Public m_szAbbrev As String
	Public m_szDescription As String
	''' <summary>
	''' The hours are converted through their string form, so the column may hold text. Non-numeric
	''' text throws InvalidCastException from CInt.
	''' </summary>
	Public m_nHoursStart As Integer
	Public m_nHoursEnd As Integer

	Public Sub New(ByRef DR As System.Data.DataRow)
		m_nID = CInt(DR("id"))

		If (IsDBNull(DR("abbrev")) = False) Then
			m_szAbbrev = CStr(DR("abbrev"))
		Else
			m_szAbbrev = ""
		End If

		If (IsDBNull(DR("description")) = False) Then
			m_szDescription = CStr(DR("description"))
		Else
			m_szDescription = ""
		End If

		If (IsDBNull(DR("hours_start")) = False) Then
			m_nHoursStart = CInt(CStr(DR("hours_start")))
		Else
			m_nHoursStart = 0
		End If

		If (IsDBNull(DR("hours_end")) = False) Then
			m_nHoursEnd = CInt(CStr(DR("hours_end")))
		Else
			m_nHoursEnd = 0
		End If
	End Sub

	''' <summary>
	''' Anything that shows the object through ToString displays the abbreviation rather than the
	''' description.
	''' </summary>
	Public Overrides Function ToString() As String
		Return m_szAbbrev
	End Function
End Class


'=============================================================================
' CLASS:    CTicketType
' PURPOSE:  Layer on top of the ticket_type table so that this information can be retrieved for the client
'           
Public Class CTicketType
	Public m_nID As Integer
	Public m_szAbbrev As String
	Public m_szDescription As String
	Public m_bSelectiveSend As Boolean
	Public m_bRenotifyType As Boolean
	Public m_bNewType As Boolean

	Public Sub New(ByRef DR As System.Data.DataRow)
		m_nID = CInt(DR("id"))
		If (IsDBNull(DR("abbrev")) = False) Then
			m_szAbbrev = CStr(DR("abbrev"))
		Else
			m_szAbbrev = ""
		End If

		If (IsDBNull(DR("description")) = False) Then
			m_szDescription = CStr(DR("description"))
		Else
			m_szDescription = ""
		End If

		' These three flags have no DBNull check, so a NULL in any of them throws
		' InvalidCastException.
		m_bSelectiveSend = CBool(DR("selective_send"))
		m_bRenotifyType = CBool(DR("renotify_type"))
		m_bNewType = CBool(DR("new_type"))
	End Sub

	Public Overrides Function ToString() As String
		Return m_szAbbrev
	End Function
End Class

'=============================================================================
' CLASS:    CTicketSearchRights
' PURPOSE:  Layer on top of Search Rights
'           
Public Class CTicketSearchRights
	Public m_nRightsType As SearchRights
	Public m_szIngroup As String
	Public m_szChannel As String
	''' <summary>
	''' m_nValue stays 0 when the setting has no ":value" part.
	''' </summary>
	Public m_nValue As Integer

	''' <summary>
	''' Example: "GRP#CH:5" gives ingroup GRP, channel CH and value 5. "GRP" gives GRP, "*" and 0.
	''' "#CH" gives "*", CH and 0.
	''' </summary>
	Public Sub New(ByVal szIngroupChannelValueSetting As String, ByVal nRightsType As SearchRights)
		Dim aParts() As String
		Dim szIngroup As String
		Dim szChannel As String
		Dim nValue As Integer

		aParts = szIngroupChannelValueSetting.Split(":".ToCharArray)
		nValue = 0
		' Split returns at least one part even for empty text, so this check in effect rejects
		' text with two or more colons, such as "A:1:2".
		If (aParts.Length < 1) Or (aParts.Length > 2) Then
			Throw New System.Exception("Invalid Server Setting [Search Rights]; Startup aborting!")
		End If

		Dim szIngroupChannel As String
		szIngroupChannel = aParts(0).Trim()
		If (aParts.Length = 2) Then
			' Integer.Parse throws FormatException on non-numeric text after the colon, as in
			' "A:x". Surrounding spaces are trimmed first.
			nValue = Integer.Parse(aParts(1).Trim)
		End If

		Dim aSub() As String

		szIngroup = "*"
		szChannel = "*"
		' The text before the colon is trimmed as a whole, but the pieces on either side of '#'
		' are not trimmed individually.
		If szIngroupChannel.IndexOf("#"c) = -1 Then
			' Old Style 
			szIngroup = szIngroupChannel
		Else
			aSub = szIngroupChannel.Split("#".ToCharArray)
			' Text with more than one '#', such as "A#B#C", is rejected.
			If (aSub.Length <> 2) Then
				Throw New System.Exception("Invalid Server Setting [Search Rights]; Startup aborting!")
			End If

			' An empty ingroup part keeps the "*" wildcard. An empty channel part, as in "GRP#",
			' is stored as an empty string and so matches only an empty channel.
			If (aSub(0).Length > 0) Then
				szIngroup = aSub(0)
			End If
			szChannel = aSub(1)
		End If

		m_szIngroup = szIngroup
		m_szChannel = szChannel
		m_nRightsType = nRightsType
		m_nValue = nValue
	End Sub

	''' <summary>
	''' A "*" field accepts any argument, and any other field needs a case-insensitive equal.
	''' Example: "*#WEB" matches ("Sales", "web") but not ("Sales", "phone").
	''' </summary>
	Public Function Matches(ByVal szIngroup As String, ByVal szChannel As String) As Boolean
		'Matches if szIngroup or this.szIngroup = "*" Or m_szIngroup = szGroup 
		If (m_szIngroup <> "*") Then
			If (String.Compare(m_szIngroup, szIngroup, True) <> 0) Then
				Return (False)
			End If
		End If

		'Matches if szChannel or this.szChannel = "*" Or m_szIngroup = szGroup 
		If (m_szChannel <> "*") Then
			If (String.Compare(m_szChannel, szChannel, True) <> 0) Then
				Return (False)
			End If
		End If

		'If Ingroup and Channel match then 
		Return (True)
	End Function

End Class

'=============================================================================
' CLASS:    CTicketSearchLimit
' PURPOSE:  Layer on top of Limit rights, which are used to limit the number of records
'           returned by the query.
Public Class CTicketSearchLimit
	Public m_szIngroup As String
	Public m_szChannel As String
	Public m_nLimitType As SearchLimit

	''' <summary>
	''' The format is the same as for search rights but without a ":value" part. Here an empty part
	''' on either side of '#' keeps "*". Colons get no special treatment, so they stay inside the
	''' names.
	''' </summary>
	Public Sub New(ByVal szIngroupChannelSetting As String, ByVal nSearchLimitType As SearchLimit)
		Dim szIngroup As String = "*"
		Dim szChannel As String = "*"

		If szIngroupChannelSetting.IndexOf("#"c) = -1 Then
			' Old Style
			szIngroup = szIngroupChannelSetting
		Else
			Dim aParts() As String
			aParts = szIngroupChannelSetting.Split("#".ToCharArray)
			' Text with more than one '#' throws.
			If (aParts.Length <> 2) Then
				Throw New System.Exception("Invalid Server Setting [Search Rights]; Startup aborting!")
			End If

			If (aParts(0).Length > 0) Then
				szIngroup = aParts(0)
			End If

			If (aParts(1).Length > 0) Then
				szChannel = aParts(1)
			End If
		End If

		m_szIngroup = szIngroup
		m_szChannel = szChannel
		m_nLimitType = nSearchLimitType
	End Sub

	''' <summary>
	''' Both fields must equal the arguments, ignoring case. A stored "*" is compared literally
	''' here, so it matches only a "*" argument.
	''' </summary>
	Public Function Matches_GROUP_AND_CHANNEL(ByVal szIngroup As String, ByVal szChannel As String) As Boolean
		If (String.Compare(m_szIngroup, szIngroup, True) = 0) Then
			If (String.Compare(m_szChannel, szChannel, True) = 0) Then
				Return (True)
			End If
		End If
		Return (False)
	End Function

	''' <summary>
	''' The ingroup must match exactly, while a stored channel of "*" accepts any channel. Example:
	''' a limit built from "GRP" matches ("grp", "Phone").
	''' </summary>
	Public Function Matches_GROUP(ByVal szIngroup As String, ByVal szChannel As String) As Boolean
		If (String.Compare(m_szIngroup, szIngroup, True) = 0) Then
			If (String.Compare(m_szChannel, szChannel, True) = 0) Or (m_szChannel = "*") Then
				Return (True)
			End If
		End If
		Return (False)
	End Function

	''' <summary>
	''' This mirrors Matches_GROUP: the channel must match exactly, and a stored ingroup of "*"
	''' accepts any ingroup. Example: a limit built from "#WEB" matches ("Sales", "web").
	''' </summary>
	Public Function Matches_CHANNEL(ByVal szIngroup As String, ByVal szChannel As String) As Boolean
		If (String.Compare(m_szIngroup, szIngroup, True) = 0) Or (m_szIngroup = "*") Then
			If (String.Compare(m_szChannel, szChannel, True) = 0) Then
				Return (True)
			End If
		End If
		Return (False)
	End Function
End Class
