Imports System.IO
Imports System.Data
Imports System.Text
Imports System.Web.Services.Protocols
Imports System.Collections
Imports System


''' <summary>
''' Holds a saved ListView column order as two parallel comma-separated strings: the column names,
''' and for each name position the display position to use. The settings are kept in a two-line file
''' under the local application data folder, and ApplyListviewColumnOrder pushes the order onto a
''' ListView.
''' </summary>
Public Class CSavedColumnOrder
    ''' <summary>
    ''' Column names joined with commas; it is compared as a whole string in
    ''' ApplyListviewColumnOrder and SetColumnList, so any change in spelling, order or count counts
    ''' as a different list.
    ''' </summary>
    Private m_szColumn_List As String   'COMMA SEPARATED
    ''' <summary>
    ''' Display positions as integers joined with commas, one per entry of m_szColumn_List at the
    ''' same index. For example, with list "id,name,date" and order "2,0,1", "name" sits at index 1
    ''' and is shown at position 0.
    ''' </summary>
    Private m_szColumn_Order As String  'COMMA SEPARATED
    Public Sub New()
        m_szColumn_List = String.Empty
        m_szColumn_Order = String.Empty
    End Sub
    Public ReadOnly Property HaveData() As Boolean
        Get
            ' Uses And rather than AndAlso, but both operands are plain length checks on non-null
            ' fields, so evaluating both has no side effect.
            Return (m_szColumn_List.Length > 0) And (m_szColumn_Order.Length > 0)
        End Get
    End Property
    ''' <summary>
    ''' Exact, case-sensitive match of one name against the comma-split list; names are not trimmed,
    ''' so "a, b" holds " b" and not "b".
    ''' </summary>
    Public Function HaveColumn(ByVal szColumn As String) As Boolean
        Dim arr() As String = m_szColumn_List.Split(CType(",", Char()))
        For Each szValue As String In arr
            If szValue = szColumn Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Serialises the first nCount entries of theOrder, e.g. nCount 3 with {2,0,1} gives "2,0,1".
    ''' The list of names is left untouched, so the caller must pass one entry per listed column.
    ''' </summary>
    Public Sub SetColumnOrder(ByVal nCount As Integer, ByRef theOrder() As Integer)
        Try
            Dim SB As New System.Text.StringBuilder()
            For nLoop As Integer = 0 To nCount - 1
                If SB.Length > 0 Then SB.Append(",")
                SB.Append(theOrder(nLoop).ToString)
            Next
            m_szColumn_Order = SB.ToString
        Catch ex As Exception
            m_szColumn_Order = String.Empty
        End Try
    End Sub
    ''' <summary>
    ''' A saved order is applied only if szColumns equals the stored list exactly and an order
    ''' exists. Otherwise the new list is adopted and the order is cleared, so the ListView keeps
    ''' the order in which its columns were added.
    ''' </summary>
    Public Sub ApplyListviewColumnOrder(ByRef szColumns As String, ByRef LV As System.Windows.Forms.ListView)
        If (szColumns = m_szColumn_List) AndAlso (m_szColumn_Order.Length > 0) Then
            'SET ORDER AFTER COLUMNS ADDED
            Dim arr() As String = m_szColumn_Order.Split(CType(",", Char()))
            ' Every entry must be an integer: Integer.Parse throws on anything else, and nothing
            ' here catches it.
            Dim NEW_ORDER(UBound(arr)) As Integer
            For nLoop As Integer = 0 To UBound(arr)
                NEW_ORDER(nLoop) = Integer.Parse(arr(nLoop))
            Next
            ' Called after the columns exist on the ListView; the array holds one display position
            ' per column, in column-index order.
            Win32API.ListView_SetColumnOrderArray(LV, NEW_ORDER)
        Else
            'LISTVIEW COLUMNS SHOULD DEFAULT CORRECTLY
            m_szColumn_List = szColumns
            m_szColumn_Order = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Looks up the name's index in the list and returns the order entry at that same index. The
    ''' order string needs at least as many entries as the list, which SetColumnList ensures.
    ''' </summary>
    Public Function GetColumnOrderOrdinal(ByVal szColumn As String) As Integer 'IF -1=NOT HAVE COLUMN
        Dim arr() As String = m_szColumn_List.Split(CType(",", Char()))
        Dim arr2() As String = m_szColumn_Order.Split(CType(",", Char()))
        For nLoop As Integer = 0 To UBound(arr)
            If arr(nLoop) = szColumn Then Return Integer.Parse(arr2(nLoop))
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Indexes the order string directly. The range check turns a negative index or one past the
    ''' last entry into -1 instead of an exception.
    ''' </summary>
    Public Function GetColumnOrderOrdinal(ByVal nColumnIndex As Integer) As Integer 'IF -1=BAD INDEX
        Dim arr() As String = m_szColumn_Order.Split(CType(",", Char()))
        If (nColumnIndex < 0) Or (nColumnIndex > UBound(arr)) Then Return -1
        Return Integer.Parse(arr(nColumnIndex))
    End Function
    ''' <summary>
    ''' A list that differs from the stored one drops the old order. If the entry counts then
    ''' differ, an identity order is built, e.g. "a,b,c" gives "0,1,2". An unchanged list with a
    ''' matching count keeps its saved order.
    ''' </summary>
    Public Sub SetColumnList(ByVal szCommaSeparatedNames As String)
        'SET COLUMN NAMES (LIST)
        '-----------------------------------------
        If m_szColumn_List <> szCommaSeparatedNames Then
            m_szColumn_Order = String.Empty
        End If
        m_szColumn_List = szCommaSeparatedNames
        '-----------------------------------------
        Dim arrName() As String = m_szColumn_List.Split(CType(",", Char()))
        Dim arrOrder() As String = m_szColumn_Order.Split(CType(",", Char()))
        If UBound(arrName) <> UBound(arrOrder) Then
            Dim SB As New System.Text.StringBuilder()
            For nLoop As Integer = 0 To UBound(arrName)
                If SB.Length > 0 Then SB.Append(",")
                SB.Append(nLoop.ToString)
            Next
            m_szColumn_Order = SB.ToString
        End If
    End Sub
    Public Sub LoadSettings()
        Try
            '-------------------------------------------------------------------------
            Dim szDirectory As String = String.Format("{0}\LANLETRA", _
                System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))
            Dim szFilename As String = szDirectory & "\TicketSearchColumns.ini"
            If System.IO.File.Exists(szFilename) Then
                Dim SR As New System.IO.StreamReader(szFilename)
                ' ReadLine returns Nothing when the file runs out of lines, so a file with fewer
                ' than two lines leaves a field as Nothing; the check below resets it.
                m_szColumn_List = SR.ReadLine()
                m_szColumn_Order = SR.ReadLine()
                SR.Close()
                'FIX COLUMNS (IF NOT APPROVED, RESET TO FACTORY DEFAULT)
                '--------------------------------------------------------------
                Dim blnReset As Boolean = False
                ' A missing line forces a reset. Otherwise every name in the list is passed
                ' through HaveColumn.
                If (Not (m_szColumn_List Is Nothing)) And (Not (m_szColumn_Order Is Nothing)) Then
                    For Each szValueInList As String In m_szColumn_List.Split(CType(",", Char()))
                        If Not (HaveColumn(szValueInList)) Then
                            blnReset = True
                            Exit For
                        End If
                    Next
                Else
                    blnReset = True
                End If
                ' A reset empties both strings, so HaveData is False and the next
                ' ApplyListviewColumnOrder takes the caller's list as given.
                If blnReset Then
                    'RESET SAVED COLUMNS TO FACTORY DEFAULT
                    m_szColumn_List = String.Empty
                    m_szColumn_Order = String.Empty
                End If
                '--------------------------------------------------------------
            End If
            '-------------------------------------------------------------------------
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Creates the folder if needed, then overwrites the file with the two strings on separate
    ''' lines, in the layout LoadSettings expects. Errors are ignored, so a failed save leaves the
    ''' previous file, or none.
    ''' </summary>
    Public Sub SaveSettings()
        Try
            Dim szDirectory As String = String.Format("{0}\LANLETRA", _
                System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))
            Dim szFilename As String = szDirectory & "\TicketSearchColumns.ini"
            If Not (System.IO.Directory.Exists(szDirectory)) Then
                System.IO.Directory.CreateDirectory(szDirectory)
            End If
            Dim SW As New System.IO.StreamWriter(szFilename)
            SW.WriteLine(m_szColumn_List)
            SW.WriteLine(m_szColumn_Order)
            SW.Close()
            SW = Nothing
        Catch ex As Exception

        End Try
    End Sub
End Class

''' <summary>
''' A row from a table with id, state, name and st columns, copied into public fields; Identical
''' compares two copies field by field.
''' </summary>
Public Class CState
    Public m_nID As Integer
    Public m_szState As String
    Public m_szName As String
    ''' <summary>
    ''' Holds the st column as stored, with no length check or padding.
    ''' </summary>
    Public m_szST As String 'COULD BE < 2 IF BAD DATA
    ''' <summary>
    ''' The DataRow must have columns named id, state, name and st; a missing column throws from the
    ''' DataRow indexer.
    ''' </summary>
    Public Sub New(ByRef DR As DataRow)
        MyBase.New()
        CopyFrom(DR)
    End Sub
    ''' <summary>
    ''' Copy constructor; the strings are shared references, which is harmless because .NET strings
    ''' are immutable.
    ''' </summary>
    Public Sub New(ByRef CS As CState)
        MyBase.New()
        CopyFrom(CS)
    End Sub
    Public Sub CopyFrom(ByRef DR As DataRow)
        ' The id is not null-checked, so a DBNull id fails the implicit conversion to Integer and
        ' throws.
        m_nID = DR("id")
        ' DBNull text columns become empty strings, so Identical never compares against Nothing
        ' for rows built from a DataRow.
        If Not (IsDBNull(DR("state"))) Then
            m_szState = DR("state")
        Else : m_szState = ""
        End If
        If Not (IsDBNull(DR("name"))) Then
            m_szName = DR("name")
        Else : m_szName = ""
        End If
        If Not (IsDBNull(DR("st"))) Then
            m_szST = DR("st")
        Else
            m_szST = ""
        End If
    End Sub
    ''' <summary>
    ''' Copies each of the four fields; used by the copy constructor.
    ''' </summary>
    Public Sub CopyFrom(ByRef CS As CState)
        m_nID = CS.m_nID
        m_szState = CS.m_szState
        m_szName = CS.m_szName
        m_szST = CS.m_szST
    End Sub
    ''' <summary>
    ''' True only when all four fields match, tested with VB string inequality; it returns at the
    ''' first difference.
    ''' </summary>
    Public Function Identical(ByRef CS As CState) As Boolean
        If m_nID <> CS.m_nID Then Return False
        If m_szState <> CS.m_szState Then Return False
        If m_szName <> CS.m_szName Then Return False
        If m_szST <> CS.m_szST Then Return False
        Return True
    End Function
End Class

''' <summary>
''' Wraps an OLE DB connection to an Access database file. Open connects, then caches the Tickets
''' date ranges, the Tickets column names, table and index names, and the Members rows; the lookup
''' members below read only these caches.
''' </summary>
Public Class CTicketArchiveMDB
    ''' <summary>
    ''' Set once by the constructor; Open builds its connection string from it.
    ''' </summary>
    Private m_szArchiveFilename As String = "" 'Full Path to LanleTra Archive Database (MDB) (Usually Hard-Coded)
    Private m_DBConnection As System.Data.OleDb.OleDbConnection = Nothing
    Private m_szLastError As String = ""
    Public ReadOnly Property LastError As String
        Get
            Return m_szLastError
        End Get
    End Property
    Public ReadOnly Property ArchiveFilename As String
        Get
            Return m_szArchiveFilename
        End Get
    End Property
    Public ReadOnly Property IsOpen As Boolean
        Get
            ' Tests only whether a connection object is held, not its live state; Open and Close
            ' keep the field Nothing whenever no open connection is held.
            If IsNothing(m_DBConnection) Then Return False
            Return True
        End Get
    End Property
    '----------------------------------------------------------------------
    'EXPOSE KNOWN POINTS IN DATABASE (FIELDS)
    '----------------------------------------------------------------------
    Private m_DateTime_Completed_MIN As DateTime = Nothing 'START DAY 00:00:00
    Private m_DateTime_Completed_MAX As DateTime = Nothing 'END DAY 23:59:59
    Private m_DateTime_WorkDate_MIN As DateTime = Nothing 'START DAY 00:00:00
    Private m_DateTime_WorkDate_MAX As DateTime = Nothing 'END DAY 23:59:59
    ''' <summary>
    ''' Caches filled by RefreshCompletedDateMINMAX and RefreshMembers. Table names are stored upper
    ''' case and ticket columns lower case, matching the case HaveTable and HaveTicketsColumn
    ''' convert their arguments to.
    ''' </summary>
    Private m_ARR_TABLES As New ArrayList(16)
    Private m_ARR_TICKET_COLUMNS As New ArrayList(64)
    Private m_ARR_INDEX As New ArrayList(64) 'FORMAT "TABLENAME.INDEXNAME"
    Private m_MEMBER_CODES As New ArrayList(2048) 'CMemberCode
    '---
    Public ReadOnly Property Min_CompletedDate() As DateTime
        Get
            ' Drops the time of day, so a stored minimum at 14:22 returns 00:00:00 of the same
            ' day. If nothing was loaded, the field is DateTime's minimum value and that day is
            ' returned.
            With m_DateTime_Completed_MIN
                Return New DateTime(.Year, .Month, .Day, 0, 0, 0)
            End With
        End Get
    End Property
    Public ReadOnly Property Max_CompletedDate() As DateTime
        Get
            ' Stretches the stored maximum to 23:59:59 of its day, so a filter using <= includes
            ' the whole last day.
            With m_DateTime_Completed_MAX
                Return New DateTime(.Year, .Month, .Day, 23, 59, 59)
            End With
        End Get
    End Property
    Public ReadOnly Property Min_WorkDate() As DateTime
        Get
            With m_DateTime_WorkDate_MIN
                Return New DateTime(.Year, .Month, .Day, 0, 0, 0)
            End With
        End Get
    End Property
    Public ReadOnly Property Max_WorkDate() As DateTime
        Get
            With m_DateTime_WorkDate_MAX
                Return New DateTime(.Year, .Month, .Day, 23, 59, 59)
            End With
        End Get
    End Property
    ''' <summary>
    ''' Uppercases the argument because the cached table names are uppercased, making the test
    ''' case-insensitive.
    ''' </summary>
    Public ReadOnly Property HaveTable(ByVal szTable As String) As Boolean
        Get
            Return m_ARR_TABLES.Contains(szTable.ToUpper)
        End Get
    End Property
    ''' <summary>
    ''' Lowercases the argument to match the cached column names, which come from the empty Tickets
    ''' query.
    ''' </summary>
    Private ReadOnly Property HaveTicketsColumn(ByVal szColumn As String) As Boolean
        Get
            Return m_ARR_TICKET_COLUMNS.Contains(szColumn.ToLower)
        End Get
    End Property
    ''' <summary>
    ''' Default property: an instance can be indexed as obj(table, index). It builds "table.index"
    ''' and compares it case-insensitively with each cached entry, e.g. ("Tickets","PrimaryKey")
    ''' looks for "Tickets.PrimaryKey".
    ''' </summary>
    Default Public ReadOnly Property HaveIndex(ByVal szTable As String, ByVal szIndex As String) As Boolean
        Get
            Dim szFinder As String = String.Format("{0}.{1}", szTable, szIndex)
            For Each szItem As String In m_ARR_INDEX
                If String.Compare(szFinder, szItem, True) = 0 Then Return True
            Next
            Return False
        End Get
    End Property
    '----------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------
    Public Sub New(ByVal szFilename As String)
        MyBase.New()
        ' The name is not checked here; an empty or wrong path shows up as a failed Open with
        ' LastError set.
        m_szArchiveFilename = szFilename 'IF EMPTY, OPEN() WILL FAIL
    End Sub
    '----------------------------------------------------------------------------------------------
    Public Function Open() As Boolean
        ' Uses the Jet 4.0 OLE DB provider; the path is wrapped in double quotes inside the Data
        ' Source value.
        Dim szConn As String = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=""{0}"";", m_szArchiveFilename)
        ' Reopening closes the current connection first, which also resets the cached date fields.
        If IsOpen Then Close()
        Dim DBConnection As System.Data.OleDb.OleDbConnection = Nothing
        Try
            DBConnection = New System.Data.OleDb.OleDbConnection(szConn)
            DBConnection.Open()
            ' Guards against a connection that reports success without reaching the Open state, so
            ' the catch block handles it like any other failure.
            If (DBConnection.State <> System.Data.ConnectionState.Open) Then
                Throw New Exception("Unknown Error; Open() succeeded but database state not open.")
            End If
            'MUST BE VALID HERE
            m_DBConnection = DBConnection
            '--------------------------------------------------------------------------------------------------
            'DEFINE TABLE DATE BOUNDARIES AND OTHER GLOBAL FIELDS
            '--------------------------------------------------------------------------------------------------
            If Not (RefreshCompletedDateMINMAX()) Then
                Throw New Exception(m_szLastError)
            End If
            ' RefreshCompletedDateMINMAX and RefreshMembers both require IsOpen and read through
            ' m_DBConnection, which is why the field is assigned before them. A date/schema
            ' failure aborts Open through the catch block.
            RefreshMembers()
            '--------------------------------------------------------------------------------------------------
            '--------------------------------------------------------------------------------------------------
        Catch ex As Exception
            ' Replaces any message set by the refresh with a combined one: a heading, a blank
            ' line, then the exception text.
            m_szLastError = String.Format("Error Opening Archive Database:{0}{0}{1}", vbCrLf, ex.Message)
            If Not (DBConnection Is Nothing) Then
                DBConnection.Dispose()
                DBConnection = Nothing
            End If
            ' Leaves the object closed after any failure, so IsOpen is False and later queries are
            ' refused.
            m_DBConnection = Nothing
            Return False
        End Try
        m_DBConnection = DBConnection
        Return True
    End Function
    ''' <summary>
    ''' Returns True only if a connection was held. Errors while closing are ignored, and the
    ''' connection field is cleared either way.
    ''' </summary>
    Public Function Close() As Boolean
        If IsOpen Then
            Try
                m_DBConnection.Close()
                m_DBConnection.Dispose()
            Catch ex As Exception
            End Try
            m_DBConnection = Nothing
            m_szLastError = ""
            '----------------------------------------------------
            m_DateTime_Completed_MIN = Nothing
            ' Resetting to Nothing makes the date fields DateTime's minimum value, not a null.
            m_DateTime_Completed_MAX = Nothing
            m_DateTime_WorkDate_MIN = Nothing
            m_DateTime_WorkDate_MAX = Nothing
            '----------------------------------------------------
            Return True
        End If
        Return False
    End Function
    '----------------------------------------------------------------------------------------------
    Public Function GetDataSet(ByVal szQuery As String) As System.Data.DataSet
        Dim nCount As Integer
        ' Runs against the current connection without checking IsOpen; callers such as
        ' RefreshMembers check it first.
        Dim COMM As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(szQuery, m_DBConnection)
        Dim DA As System.Data.OleDb.OleDbDataAdapter
        Dim DS As New System.Data.DataSet
        Try
            DA = New System.Data.OleDb.OleDbDataAdapter
            DA.SelectCommand = COMM
            nCount = DA.Fill(DS)
        Catch ex As Exception
            ' Failure is signalled by returning Nothing with LastError set, so every caller must
            ' test for Nothing before using Tables(0).
            m_szLastError = ex.Message
            Return Nothing
        End Try
        Return DS
    End Function
    '----------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------
    Public Function RefreshMembers() As Boolean
        'PRE-LOAD MEMBERS
        '-------------------------------------------------------------------
        If Not (IsOpen) Then
            ' Same guard as RefreshCompletedDateMINMAX, so a closed object reports a message
            ' instead of throwing from the query.
            m_szLastError = "Database Not Open!"
            Return False
        End If
        Dim DS As System.Data.DataSet = Nothing
        Try
            ' The list is cleared before the query, so a failed refresh leaves it empty or partly
            ' filled, not holding the old members.
            m_MEMBER_CODES.Clear()
            DS = Me.GetDataSet("SELECT * FROM Members ORDER BY code")
            If DS Is Nothing Then Return False
            For Each DR As DataRow In DS.Tables(0).Rows
                ' Rows are added in code order from the query; every lookup below is a linear scan
                ' that returns the first match.
                m_MEMBER_CODES.Add(New CMemberCode(DR))
            Next
        Catch ex As Exception
            m_szLastError = ex.Message
            Return False
        Finally
            ' Finally disposes the DataSet on success, on failure and on the early Return Nothing
            ' path alike.
            If Not (DS Is Nothing) Then
                DS.Dispose()
                DS = Nothing
            End If
        End Try
        Return True
    End Function
    Public Function HAVE_MEMBER(ByRef szMemberCode As String) As Boolean
        For Each CMC As CMemberCode In m_MEMBER_CODES
            ' Case-insensitive, unlike GET_MEMBER_GROUP_CODE and GET_MEMBER_ID, which use the =
            ' operator.
            If String.Compare(CMC.m_szMemberCode, szMemberCode, True) = 0 Then Return True 'NOTE CASE-INSENSITIVE
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns "" for an unknown id, which callers cannot tell apart from a member whose code is
    ''' empty.
    ''' </summary>
    Public Function GET_MEMBER_CODE(ByVal nMemberID As Integer) As String
        For Each CMC As CMemberCode In m_MEMBER_CODES
            If CMC.m_nMemberID = nMemberID Then Return CMC.m_szMemberCode
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Returns the cached object itself, so a change to its fields changes what every later lookup
    ''' sees.
    ''' </summary>
    Public Function GET_MEMBER(ByVal nMemberID As Integer) As CMemberCode
        For Each CMC As CMemberCode In m_MEMBER_CODES
            If CMC.m_nMemberID = nMemberID Then Return CMC
        Next
        Return Nothing 'Not Found
    End Function
    Public Function GET_MEMBER_GROUP_CODE(ByVal szMemberCode As String) As String
        For Each CMC As CMemberCode In m_MEMBER_CODES
            ' Uses = instead of the ignore-case compare in HAVE_MEMBER, and returns "" when the
            ' code is not found.
            If (szMemberCode = CMC.m_szMemberCode) Then Return CMC.m_szGroupCode
        Next
        Return ""
    End Function
    ''' <summary>
    ''' The result goes out through the ByRef nMemberID, which is left unchanged when the code is
    ''' not found; check the Boolean before using it.
    ''' </summary>
    Public Function GET_MEMBER_ID(ByVal szMemberCode As String, ByRef nMemberID As Integer) As Boolean
        For Each CMC As CMemberCode In m_MEMBER_CODES
            If (szMemberCode = CMC.m_szMemberCode) Then
                nMemberID = CMC.m_nMemberID
                Return True
            End If
        Next
        Return False 'NOT FOUND
    End Function
    Public Function GET_MEMBER_CODES_ARRAY() As ArrayList
        ' Hands out the internal list, not a copy; adding or removing items affects every lookup
        ' and is undone by the next RefreshMembers.
        Return m_MEMBER_CODES
    End Function
    '----------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------
    Public Function RefreshCompletedDateMINMAX() As Boolean
        'DEFINE OUTSIDE FIELD BOUNDARIES
        'RESET FIELDS
        '-----------------------------------------------------------------------------------------
        If Not (IsOpen) Then
            ' Callers such as Open rely on this False/LastError pair rather than an exception.
            m_szLastError = "Database Not Open!"
            Return False
        End If
        ' Clears the table and column caches so a repeated refresh does not duplicate their
        ' entries.
        m_ARR_TABLES.Clear()
        m_ARR_TICKET_COLUMNS.Clear()
        '-----------------------------------------------------------------------------------------
        'BEGIN LOADING SCHEMA INFORMATION
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        Dim DS As DataSet = Nothing
        ' One aggregate query returns both date ranges, but only from rows where both dates pass
        ' the WHERE cutoff. An aggregate always yields one row, even with no matching tickets,
        ' which makes Rows(0) safe.
        DS = Me.GetDataSet("SELECT MIN([completed]), MAX([completed]), MIN([work_date]), MAX([work_date]) FROM [Tickets] WHERE [completed] >= #1980-01-01# AND [work_date] >= #1980-01-01#")
        If DS Is Nothing Then
            m_szLastError = "Failed to get Ticket table date ranges from database."
            Return False
        End If
        Dim DT As DataTable = DS.Tables(0)
        Dim DR As DataRow = DT.Rows(0)
        ' A NULL aggregate, when no rows qualify, leaves the field at its previous value.
        If Not (IsDBNull(DR(0))) Then m_DateTime_Completed_MIN = DR(0)
        If Not (IsDBNull(DR(1))) Then m_DateTime_Completed_MAX = DR(1)
        If Not (IsDBNull(DR(2))) Then m_DateTime_WorkDate_MIN = DR(2)
        If Not (IsDBNull(DR(3))) Then m_DateTime_WorkDate_MAX = DR(3)
        DR = Nothing
        DT = Nothing
        DS.Dispose()
        DS = Nothing
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------
        DS = Me.GetDataSet("SELECT * FROM [Tickets] WHERE 1=0")  'INIT Columns
        ' WHERE 1=0 returns no rows but still fills the column collection, which is all that is
        ' read from it.
        If DS Is Nothing Then
            m_szLastError = "Failed to get fields from database."
            Return False
        End If
        DT = DS.Tables(0)
        For Each DC As DataColumn In DT.Columns
            ' Lowercased so HaveTicketsColumn can match without regard to case.
            m_ARR_TICKET_COLUMNS.Add(DC.ColumnName.ToLower)
        Next
        '----------------------------------------------------------------------------------------------------
        'FETCH TABLE NAMES
        '----------------------------------------------------------------------------------------------------
        'ALSO STORES RESULTS INTO m_ARR_TABLES()
        Dim Restrictions() As Object = New Object() {Nothing, Nothing, Nothing, "TABLE"}
        ' The fourth restriction is the table type, so only user tables are returned and system
        ' tables and views are skipped.
        DT = m_DBConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, Restrictions)
        If DT Is Nothing Then
            m_szLastError = "Failed to get database schema."
            Return False
        End If
        For Each DR In DT.Rows
            ' CStr on TABLE_TYPE keeps the comparison a plain string test; the restriction above
            ' already limits the rows to this type.
            If CStr(DR.Item("TABLE_TYPE")) = "TABLE" Then 'SHOULD ALWAYS BE TRUE
                m_ARR_TABLES.Add(CStr(DR.Item("TABLE_NAME")).ToUpper)
            End If
        Next
        DT.Dispose()
        DT = Nothing
        '----------------------------------------------------------------------------------------------------
        'FETCH INDEX NAMES
        '----------------------------------------------------------------------------------------------------
        ReDim Restrictions(3)
        ' All four restrictions are Nothing, so the Indexes schema returns every index of every
        ' table.
        Restrictions(0) = Nothing
        Restrictions(1) = Nothing
        Restrictions(2) = Nothing
        Restrictions(3) = Nothing
        ' Index schema rows come one per indexed column, with ORDINAL_POSITION numbering the
        ' columns inside each index.
        DT = m_DBConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Indexes, Restrictions)
        If DT Is Nothing Then
            m_szLastError = "Failed to get database schema."
            Return False
        End If
        For Each DR In DT.Rows
            ' Keeping only ordinal 1 records each index once, e.g. a three-column index adds one
            ' "table.index" entry, not three.
            If CInt(DR.Item("ORDINAL_POSITION")) = 1 Then 'SIMPLIFY (ONE INDEX LIST PER ENTRY)
                m_ARR_INDEX.Add(String.Format("{0}.{1}", DR.Item("TABLE_NAME"), DR.Item("INDEX_NAME")))
            End If
        Next
        DT.Dispose()
        DT = Nothing
        '----------------------------------------------------------------------------------------------------
        '----------------------------------------------------------------------------------------------------
        Return True
    End Function
    '----------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------
End Class
