''' <summary>
''' Holds one member code record read from a DataRow: the ID, code, name, group code, description
''' and an optional tier2 flag. ToString returns the code.
''' </summary>
Public Class CMemberCode
    Public m_nMemberID As Integer
    Public m_szMemberCode As String
    Public m_szName As String
    Public m_szDescription As String
    Public m_szGroupCode As String
    Public m_bTier2 As Boolean

    Public Sub New(ByRef DR As DataRow)
        ' member_id and code are read with no null check. The other text columns fall back to
        ' String.Empty.
        m_nMemberID = DR.Item("member_id")
        m_szMemberCode = DR.Item("code")
        If IsDBNull(DR.Item("name")) = False Then
            m_szName = DR.Item("name")
        Else
            m_szName = String.Empty
        End If
        If IsDBNull(DR.Item("group_code")) = False Then
            m_szGroupCode = DR.Item("group_code")
        Else
            m_szGroupCode = String.Empty
        End If
        If IsDBNull(DR.Item("description")) = False Then
            m_szDescription = DR.Item("description")
        Else
            m_szDescription = String.Empty
        End If
        Try
            ' tier2 is read only when the table has that column. Otherwise, or if the conversion
            ' throws, m_bTier2 keeps False.
            If DR.Table.Columns.Contains("tier2") = True Then
                m_bTier2 = DR.Item("tier2")
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Overrides Function ToString() As String
        Return m_szMemberCode
    End Function

End Class
