''' <summary>
''' Holds one county's combined state-and-county code and its state and county names. An instance is
''' filled from a DataRow or copied from another instance, and Identical compares all three fields.
''' </summary>
Public Class CCounty
    Public m_szFIPS As String
    Public m_szSTATE As String
    Public m_szCOUNTY As String

    Public Sub New(ByRef DR As DataRow)
        Me.CopyFrom(DR)
    End Sub
    Public Sub New(ByRef C As CCounty)
        Me.CopyFrom(C)
    End Sub

    ''' <summary>
    ''' Null columns get placeholders. For example, st "12" with a null co gives m_szFIPS "12000".
    ''' Null state and county become "XX" and "UNKNOWN".
    ''' </summary>
    Public Sub CopyFrom(ByRef DR As DataRow)
        Dim szCO As String
        Dim szST As String
        If IsDBNull(DR.Item("st")) = False Then
            szST = DR.Item("st")
        Else
            szST = "00"
        End If
        If IsDBNull(DR.Item("co")) = False Then
            szCO = DR.Item("co")
        Else
            szCO = "000"
        End If
        m_szFIPS = String.Format("{0}{1}", szST, szCO)
        If IsDBNull(DR.Item("state")) = False Then
            m_szSTATE = DR.Item("state")
        Else
            m_szSTATE = "XX"
        End If
        If IsDBNull(DR.Item("county")) = False Then
            m_szCOUNTY = DR.Item("county")
        Else
            m_szCOUNTY = "UNKNOWN"
        End If
    End Sub

    Public Sub CopyFrom(ByRef C As CCounty)
        m_szFIPS = C.m_szFIPS
        m_szSTATE = C.m_szSTATE
        m_szCOUNTY = C.m_szCOUNTY
    End Sub

    ''' <summary>
    ''' The string comparison is case-sensitive, and all three fields must match for True.
    ''' </summary>
    Public Function Identical(ByRef C As CCounty) As Boolean
        If m_szFIPS <> C.m_szFIPS Then Return False
        If m_szSTATE <> C.m_szSTATE Then Return False
        If m_szCOUNTY <> C.m_szCOUNTY Then Return False
        Return True
    End Function

    Public Overrides Function ToString() As String
        ' For example, county "Polk" and state "FL" gives "Polk, FL".
        Return String.Format("{0}, {1}", m_szCOUNTY, m_szSTATE)
    End Function

End Class
