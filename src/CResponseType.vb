' Holds one response type read from a data row: null abbrev or description become empty strings,
' and ToString shows "abbrev: description".
Option Explicit On 

Public Class CResponseType

    Public m_nID As Integer
    Public m_szAbbrev As String
    Public m_szDescription As String
    Public m_bAllowed As Boolean

    Public Sub New(ByRef DR As System.Data.DataRow)
        m_nID = DR("id")
        If Not IsDBNull(DR("abbrev")) Then
            m_szAbbrev = DR("abbrev")
        Else : m_szAbbrev = ""
        End If
        If Not IsDBNull(DR("description")) Then
            m_szDescription = DR("description")
        Else : m_szDescription = ""
        End If
        m_bAllowed = DR("allowed")
    End Sub

    ''' <summary>
    ''' Example: abbrev "Y" and description "Yes" give "Y: Yes".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0}: {1}", m_szAbbrev, _
        m_szDescription)
    End Function


End Class
