Public Structure BlockLabels
    Dim text As String
    Dim font As Drawing.Font
    Dim brush As Drawing.Brush
    Dim point As PolyMap.MapPoint
    Dim rect As Drawing.SizeF
    Dim fill As Drawing.SolidBrush
    Dim line As PolyMap.MapLine
End Structure
''' <summary>
''' NoLimits is 0, the value of an unset SearchLimit.
''' </summary>
Public Enum SearchLimit
    NoLimits
    Phone
    PhoneAndMember
    Member
    PhoneOrMember
End Enum
Public Enum SearchRights
    ''' <summary>
    ''' Numbering starts at 1, so the members below run 2 to 12 and 0 matches no member.
    ''' </summary>
    MemberAccessNoCheck = 1     'if user account has full access
    ForceOperator               'if user must be operator even when calling from home
    DataSourceEnabled
    MaxSearchDays
    CommentsTab
    VerifiesTab
    MemberMapDataView
    MemberMapDataViewByMemberAccess
    MembersTab
    PolygonTab
    LTSLanletraTicketsOnlyLimit   'if ltsdbnewtin tickets search is limited to lanletra only
    VoiceRecording              'if the user has the option to download the voice recording associated with the ticket
End Enum
