''' <summary>
''' Holds a caller type's abbreviation and description, either left as Nothing or filled from a
''' DataRow with "abbrev" and "description" columns.
''' </summary>
Public Class CCallerType
    Public m_szAbbrev As String 'short description
    Public m_szDescription As String 'long description

    Public Sub New()
        m_szAbbrev = Nothing
        m_szDescription = Nothing
    End Sub
    ''' <summary>
    ''' Database nulls become empty strings, so afterwards neither field is Nothing, unlike after
    ''' the default constructor.
    ''' </summary>
    Public Sub New(ByRef DR As DataRow)
        m_szAbbrev = Nothing
        m_szDescription = Nothing

        If IsDBNull(DR.Item("abbrev")) = True Then
            m_szAbbrev = ""
        Else
            m_szAbbrev = DR.Item("abbrev")
        End If
        If IsDBNull(DR.Item("description")) = True Then
            m_szDescription = ""
        Else
            m_szDescription = DR.Item("description")
        End If
    End Sub
    ''' <summary>
    ''' Only the abbreviation is shown wherever this object is formatted as text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_szAbbrev
    End Function

End Class
