''' <summary>
''' Holds a fixed description of one ticket column: descriptive text, a label, the column name, its
''' data type (string, date-time or bit) and whether it is a default column. Every value is set once
''' by the constructor and is then only read through the functions, since the fields are private and
''' have no setters. ToString returns the description, so the object shows as its description
''' wherever it is turned into text. The arguments are not checked, so strings that are Nothing are
''' kept as given.
''' </summary>
Public Class CTicketColumn

    Private m_szColumnDescription As String
    Private m_szColumnLabel As String
    Private m_szColumnName As String

    Private m_nColumnType As TicketColumnType

    Private m_bDefaultColumn As Boolean
    Public Enum TicketColumnType As Integer
        Type_String = 0
        Type_DateTime = 1
        Type_Bit = 2
    End Enum

    Public Sub New(ByVal szColumnDescription As String, ByVal szColumnLabel As String, ByVal szColumnName As String, ByVal nColumnType As TicketColumnType, ByVal bDefaultColumn As Boolean)

        m_szColumnDescription = szColumnDescription
        m_szColumnLabel = szColumnLabel
        m_szColumnName = szColumnName

        m_nColumnType = nColumnType

        m_bDefaultColumn = bDefaultColumn

    End Sub


    Public Function IsDefault() As Boolean
        Return m_bDefaultColumn
    End Function
    Public Function ColumnName() As String
        Return m_szColumnName
    End Function

    Public Function ColumnLabel() As String
        Return m_szColumnLabel
    End Function

    Public Function ColumnType() As TicketColumnType
        Return m_nColumnType
    End Function

    Public Function ColumnDescription() As String
        Return m_szColumnDescription
    End Function

    Public Overrides Function ToString() As String
        Return m_szColumnDescription
    End Function

End Class
