' Builds a ticket category from a DataRow's id, abbrev and description columns, storing database
' nulls in the two text fields as empty strings, and represents the category as text by its
' abbreviation.
Option Strict On
Option Explicit On

Public Class CTicketCategory

    Public m_nID As Integer
    Public m_szAbbrev As String
    Public m_szDescription As String

    Public Sub New(ByRef DR As DataRow)

        ' The id column is required: CInt throws if it holds DBNull, whereas the two text columns
        ' fall back to empty strings.
        m_nID = CInt(DR("id"))
        If Not IsDBNull(DR("abbrev")) Then
            Me.m_szAbbrev = CType(DR("abbrev"), String)
        Else
            Me.m_szAbbrev = ""
        End If
        If Not IsDBNull(dr("description")) Then
            Me.m_szDescription = CType(dr("description"), String)
        Else
            Me.m_szDescription = ""
        End If

    End Sub


    ''' <summary>
    ''' Returns the abbreviation, which is empty when the row's abbrev was null.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return (m_szAbbrev)
    End Function
End Class
