' Stand-in for the center's application server and the SQL Server behind it, which can't be had
' here. It answers the client's HTTP protocol on 127.0.0.1: the /Parsley clock, the encrypted
' commands on /LanletraRequest (getver, GetIni, time, sqlds, sqlbulk, the map's QMBulk and QMcmd,
' see Map.vb), the crash reports, the VGIN map service (Vgin.vb) and the voice recordings
' (Voice.vb), and
' runs the client's T-SQL on an in-memory SQLite database made from seed.sql (see TSql.vb).
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports Mono.Data.Sqlite

Public Class Server
    Private m_Listener As New HttpListener()
    Private m_Db As SqliteConnection
    Private m_ExePath As String
    Private m_Settings As String
    Private m_Thread As Thread
    Private m_Map As Map
    Private m_YearFiles As New List(Of String)
    Private m_Port As Integer
    Public Const LongTermBase As String = "TICKETS"
    Private Const VginPath As String = "/arcgis/services/VBMP2006_2007/MapServer"

    ' port: where to listen; exePath: the TicketSearch.exe whose version getver answers and
    ' which is served for download; center: the center name to report, or Nothing for the one
    ' in settings.ini; longTermPort: the port of the long-term storage server that the settings
    ' name, or 0 for none; longTerm: this instance is that long-term server, whose per-year
    ' databases <LongTermBase>_YYYY hold the seed tickets moved back one and two years.
    Public Sub New(ByVal port As Integer, ByVal exePath As String, ByVal center As String,
                   Optional ByVal longTermPort As Integer = 0, Optional ByVal longTerm As Boolean = False)
        Dim folder As String = Path.GetDirectoryName(New Uri(GetType(Server).Assembly.CodeBase).LocalPath)
        Dim seed As String = File.ReadAllText(Path.Combine(folder, "seed.sql"))
        m_ExePath = Path.GetFullPath(exePath)
        m_Port = port
        m_Settings = File.ReadAllText(Path.Combine(folder, "settings.ini"))
        m_Settings = m_Settings.Replace("{port}", port.ToString())
        m_Settings = If(longTermPort = 0, Regex.Replace(m_Settings, "(?m)^.*\{lts\}.*$", ""), m_Settings.Replace("{lts}", longTermPort.ToString()))
        If Not String.IsNullOrEmpty(center) Then
            m_Settings = Regex.Replace(m_Settings, "(?m)^center=.*$", "center=" & center)
        End If
        m_Db = New SqliteConnection("Data Source=:memory:")
        m_Db.Open()
        Execute(seed, New String() {})
        If longTerm Then
            For years As Integer = 1 To 2
                Dim file As String = Path.GetTempFileName()
                m_YearFiles.Add(file)
                Using year As New SqliteConnection("Data Source=" & file)
                    year.Open()
                    Using command As New SqliteCommand(seed & YearsBack(years), year)
                        command.ExecuteNonQuery()
                    End Using
                End Using
                Execute(String.Format("ATTACH DATABASE @p0 AS [{0}_{1}]", LongTermBase, Now.Year - years), New String() {file})
            Next
        End If
        m_Map = New Map(AddressOf Run)
        m_Listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
    End Sub

    ' Moves the dates of the tickets and their records the given years back.
    Private Shared Function YearsBack(ByVal years As Integer) As String
        Dim sql As New StringBuilder()
        For Each column As String In {"Tickets.completed", "Tickets.started", "Tickets.work_date", "Tickets.expires", "Tickets.original_date",
                                      "Tickets.client_time", "Ticket_Deliveries.delivered", "Ticket_Responses.responded",
                                      "Ticket_Verifies.verified", "Ticket_Verifies.completed", "Ticket_Appointments.appointment_date", "Ticket_Updates.updated"}
            Dim parts() As String = column.Split("."c)
            sql.AppendFormat(";UPDATE {0} SET {1} = datetime({1}, '-{2} years')", parts(0), parts(1), years)
        Next
        Return sql.ToString()
    End Function

    Public Sub Start()
        m_Listener.Start()
        m_Thread = New Thread(AddressOf Serve)
        m_Thread.IsBackground = True
        m_Thread.Start()
    End Sub

    Public Sub [Stop]()
        m_Listener.Close()
        m_Thread.Join()
        m_Db.Close()
        For Each file As String In m_YearFiles
            IO.File.Delete(file)
        Next
    End Sub

    ' One request at a time, so the database connection is never shared between threads.
    Private Sub Serve()
        Do
            Dim context As HttpListenerContext
            Try
                context = m_Listener.GetContext()
            Catch ex As Exception
                Exit Do
            End Try
            Try
                Handle(context)
            Catch ex As Exception
                Reply(context, "ERR - " & ex.Message)
            End Try
        Loop
    End Sub

    Private Sub Handle(ByVal context As HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        Dim urlPath As String = request.Url.AbsolutePath
        Dim body As String = ""
        If request.HasEntityBody Then
            Using reader As New StreamReader(request.InputStream, Encoding.ASCII)
                body = reader.ReadToEnd()
            End Using
        End If

        If request.HttpMethod = "GET" AndAlso urlPath.ToLower() = "/parsley" Then
            Reply(context, Now.ToString("yyyy-MM-dd HH:mm:ss"))
        ElseIf request.HttpMethod = "GET" AndAlso urlPath.EndsWith("/" & Path.GetFileName(m_ExePath), StringComparison.OrdinalIgnoreCase) Then
            Reply(context, File.ReadAllBytes(m_ExePath))
        ElseIf request.HttpMethod = "GET" AndAlso m_Map.Image(urlPath) IsNot Nothing Then
            Reply(context, m_Map.Image(urlPath))
        ElseIf request.HttpMethod = "GET" AndAlso urlPath.EndsWith(".wav") Then
            Dim wav As Byte() = Voice.Recording(AddressOf Run, urlPath)
            If wav Is Nothing Then context.Response.StatusCode = 500
            Reply(context, If(wav, Encoding.ASCII.GetBytes("No recording")))
        ElseIf request.HttpMethod = "POST" AndAlso urlPath = "/LanletraRequest" Then
            Reply(context, Command(body))
        ElseIf request.HttpMethod = "POST" AndAlso urlPath = VginPath Then
            context.Response.ContentType = "text/xml; charset=utf-8"
            Reply(context, Vgin.Answer(body))
        ElseIf request.HttpMethod = "POST" AndAlso urlPath.ToLower() = "/newtinweb/errorreport.nas" Then
            Execute("INSERT INTO error_reports (received, message) VALUES (datetime('now', 'localtime'), @p0)",
                    New String() {Web.HttpUtility.ParseQueryString(body)("msg")})
            Reply(context, "ok")
        Else
            context.Response.StatusCode = 404
            Reply(context, "ERR - Not found: " & urlPath)
        End If
    End Sub

    Private Shared Sub Reply(ByVal context As HttpListenerContext, ByVal text As String)
        Reply(context, Encoding.ASCII.GetBytes(text))
    End Sub

    ' Compressed with deflate where the request accepts it, as the real server answers.
    Private Shared Sub Reply(ByVal context As HttpListenerContext, ByVal bytes() As Byte)
        If ("" & context.Request.Headers("Accept-Encoding")).ToLower().Contains("deflate") Then
            Dim packed As New MemoryStream()
            Using deflate As New Compression.DeflateStream(packed, Compression.CompressionMode.Compress)
                deflate.Write(bytes, 0, bytes.Length)
            End Using
            bytes = packed.ToArray()
            context.Response.AddHeader("Content-Encoding", "deflate")
        End If
        context.Response.ContentLength64 = bytes.Length
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    ' The body is a 6-character key and Crypto.f(key, True, "<time> GMT;account;password;command[;argument]").
    Public Function Command(ByVal body As String) As String
        If body.Length < 6 Then Return "ERR - Malformed request"
        Dim fields() As String = Crypto.f(body.Substring(0, 6), False, body.Substring(6)).Split(New Char() {";"c}, 5)
        If fields.Length < 4 Then Return "ERR - Malformed request"
        If Not LoggedIn(fields(1), fields(2)) Then Return "ERR - Invalid account or password"
        Dim argument As String = If(fields.Length > 4, fields(4), "")
        Select Case fields(3).ToLower()
            Case "getver"
                Return AssemblyName.GetAssemblyName(m_ExePath).Version.ToString()
            Case "getini"
                Return If(argument = "DB=", "DB=" & LongTermBase, m_Settings)
            Case "time"
                Return Now.ToString("yyyy-MM-dd HH:mm:ss")
            Case "sqlds", "sqlbulk"
                Return Query(argument)
            Case "delivery"
                Return Delivery(argument.Split(New Char() {";"c}, 5)(4))
            Case "qmbulk"
                Return m_Map.Bulk(argument)
            Case "qmcmd"
                Return m_Map.Zoom(argument)
            Case Else
                Return "ERR - Unknown command: " & fields(3)
        End Select
    End Function

    ' The link of the center's web login page that starts the program with the given account and
    ' password, which the program then checks with this server:
    ' <url>?<hex of key + Crypto.f(key, "host,port,account,password,login time,exe")>#. made is the login time.
    Public Function Link(ByVal account As String, ByVal password As String, ByVal made As Date) As String
        Dim key As String = Crypto.Password(6)
        Dim fields As String = String.Join(",", New String() {"127.0.0.1", m_Port.ToString(), account, password, made.ToString(), Path.GetFileName(m_ExePath)})
        Return String.Format("http://127.0.0.1:{0}/ticketsearch/{1}?{2}#", m_Port, Path.GetFileName(m_ExePath), Crypto.HexEncode(key & Crypto.f(key, True, fields)))
    End Function

    ' The delivery system's transcript of RECALL TKT <ticket>-<revision> FMT 2: the echoed
    ' command, a header line and the seed ticket's text.
    Private Function Delivery(ByVal command As String) As String
        Dim recall As Match = Regex.Match(command, "^RECALL TKT (\S+)-(\S+) FMT 2$")
        If Not recall.Success Then Return "ERR - Unknown delivery command: " & command
        Dim tickets As DataTable = Run("SELECT * FROM Tickets WHERE ticket = @p0 AND revision = @p1", New String() {recall.Groups(1).Value, recall.Groups(2).Value})
        If tickets.Rows.Count = 0 Then Return "ERR - No such ticket: " & recall.Groups(1).Value
        With tickets.Rows(0)
            ' The echoed command ends with one character before the transcript.
            Return command & vbLf & String.Join(vbCrLf, New String() {
                String.Format("MBRCOD 00001 STANDIN {0:yyyy/MM/dd HH:mm} {1} {2} {3} {4} {5}", .Item("completed"), .Item("ticket"), .Item("priority"), .Item("type"), .Item("revision"), .Item("category")),
                "Company: " & CStr(.Item("name")),
                "County: " & CStr(.Item("county")) & "  Place: " & CStr(.Item("place")),
                "Street: " & CStr(.Item("st_from_address")) & " " & CStr(.Item("street")),
                "Location: " & CStr(.Item("location")),
                "* "})
        End With
    End Function

    Private Function LoggedIn(ByVal account As String, ByVal password As String) As Boolean
        Dim users As DataTable = Run("SELECT account FROM Users WHERE account = @p0 AND password = @p1", New String() {account, password})
        Return users.Rows.Count = 1
    End Function

    ' One DataTable per statement that gives a result, in order, written with its schema.
    Private Function Query(ByVal batch As String) As String
        Dim ds As New DataSet()
        Try
            For Each statement As String In TSql.Split(batch)
                Dim table As DataTable
                If statement.StartsWith("EXEC ", StringComparison.OrdinalIgnoreCase) Then
                    table = Procedure(statement)
                Else
                    table = Run(TSql.Rewrite(statement), New String() {})
                End If
                If table IsNot Nothing AndAlso table.Columns.Count > 0 Then
                    table.TableName = "Table" & ds.Tables.Count
                    ds.Tables.Add(table)
                End If
            Next
        Catch ex As Exception
            Return "ERR - " & ex.Message
        End Try
        Dim output As New MemoryStream()
        Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(output, New Xml.XmlWriterSettings With {.Encoding = Encoding.ASCII})
            ds.WriteXml(writer, XmlWriteMode.WriteSchema)
        End Using
        Return Encoding.ASCII.GetString(output.ToArray())
    End Function

    ' The stored procedures the client calls, with their quoted arguments.
    Private Function Procedure(ByVal statement As String) As DataTable
        Dim name As String = Regex.Match(statement, "^EXEC\s+(\w+)", RegexOptions.IgnoreCase).Groups(1).Value
        Dim args As New List(Of String)
        For Each quoted As Match In Regex.Matches(statement, "'((?:[^']|'')*)'")
            args.Add(quoted.Groups(1).Value.Replace("''", "'"))
        Next
        Select Case name.ToLower()
            Case "ticketsearch_logticketsearch", "ticketsearch_logticketprint"
                Execute("INSERT INTO ticketsearch_log (logged, procedure_name, account, arguments) VALUES (datetime('now', 'localtime'), @p0, @p1, @p2)",
                        New String() {name, args(0), String.Join(";", args.ToArray())})
                Return Run("SELECT 1 AS result", New String() {})
            Case "ticketsearch_emaildelivery"
                ' user, database, e-mail, company, contact, tickets in 13-character cells.
                Dim count As Integer = 0
                For cell As Integer = 0 To args(5).Length - 1 Step 13
                    Dim ticket As String = args(5).Substring(cell, Math.Min(13, args(5).Length - cell))
                    Execute("INSERT INTO email_deliveries (queued, account, db, email, company, contact, ticket, revision) VALUES (datetime('now', 'localtime'), @p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                            New String() {args(0), args(1), args(2), args(3), args(4), ticket.Substring(0, Math.Min(10, ticket.Length)).Trim(), If(ticket.Length > 10, ticket.Substring(10).Trim(), "")})
                    count += 1
                Next
                Return Run("SELECT 1 AS result_code, @p0 AS result_text, @p1 AS count_deliv", New String() {"Queued", count.ToString()})
            Case Else
                Throw New Exception("Unknown procedure " & name)
        End Select
    End Function

    Private Function Run(ByVal sql As String, ByVal values() As String) As DataTable
        Dim table As New DataTable()
        Using command As SqliteCommand = Prepare(sql, values), adapter As New SqliteDataAdapter(command)
            adapter.Fill(table)
        End Using
        Return table
    End Function

    Private Sub Execute(ByVal sql As String, ByVal values() As String)
        Using command As SqliteCommand = Prepare(sql, values)
            command.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Prepare(ByVal sql As String, ByVal values() As String) As SqliteCommand
        Dim command As New SqliteCommand(sql, m_Db)
        For i As Integer = 0 To values.Length - 1
            command.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return command
    End Function

End Class
