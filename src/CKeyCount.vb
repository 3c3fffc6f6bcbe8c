''' <summary>
''' Pairs a string key with an integer count, starting as an empty key and zero.
''' </summary>
Public Class CKeyCount
    Public m_szKey As String
    Public m_nCount As Integer

    Public Sub New()
        m_szKey = String.Empty
        m_nCount = 0
    End Sub
    Public Sub New(ByVal szKey As String, ByVal nCount As Integer)
        m_szKey = szKey
        m_nCount = nCount
    End Sub
End Class
