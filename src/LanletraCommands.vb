Imports System.Net, System.IO, System.Xml, System.Threading
''' <summary>
''' Client-side session for the Lanletra server. It holds the host, port and credentials. Each
''' request method re-checks the login age, sends a request wrapped with Crypto.f over HTTP,
''' inflates a deflate reply when one comes back, and then either returns replies that start with
''' ERR or throws them. LiveUpdate (desktop launch) or LoginFromWeb (browser launch) has to run
''' first so that host, port, account and password are filled.
''' </summary>
Public Class LanletraCommands

#Region " STUFF "

    ''' <summary>
    ''' m_web_host and m_web_port are the endpoint every request uses. The A and B pairs are
    ''' optional alternates read from the .ini file, and GeminiAsk and LiveUpdate copy one of them
    ''' into m_web_host and m_web_port. Failover is offered only when both alternate hosts are
    ''' non-Nothing.
    ''' </summary>
    Private m_account, m_password, m_web_host As String, m_web_port As Short, m_web_hostA, m_web_hostB As String, m_web_portA, m_web_portB As Short
    ''' <summary>
    ''' m_login_time starts the session clock that each request method tests. m_web_path is the base
    ''' URL that GetNap and GetNapByteArray put in front of their paths. LiveUpdate leaves
    ''' m_relative_path ending in "/".
    ''' </summary>
    Private m_login_time As DateTime, m_web_name, m_web_path, m_relative_path As String
    ''' <summary>
    ''' Requests are refused once the hours since m_login_time reach m_max_login_hours. With the
    ''' default of 24, a login at 09:00 expires at 09:00 the next day. m_proxy only adds an extra
    ''' Proxy request header to each call.
    ''' </summary>
    Private m_max_login_hours As Integer = 24, m_proxy As Boolean = False
    ''' <summary>
    ''' Thread that hands the stored credentials to local callers on a loopback port. LiveUpdate
    ''' starts it only after the client and server versions match.
    ''' </summary>
    Private thrAutoLogon As Thread
    ''' <summary>
    ''' SetProxy passes this object the Parsley URL to obtain proxy settings before the first server
    ''' time request.
    ''' </summary>
    Public GetProxy As New clsGetProxy

    Public Property account() As String
        Get
            Return m_account
        End Get
        Set(ByVal Value As String)
            m_account = Value
        End Set
    End Property

    Public Property password() As String
        Get
            Return m_password
        End Get
        Set(ByVal Value As String)
            m_password = Value
        End Set
    End Property

    Public Property web_host() As String
        Get
            Return m_web_host
        End Get
        Set(ByVal Value As String)
            m_web_host = Value
        End Set
    End Property

    Public Property web_port() As Short
        Get
            Return m_web_port
        End Get
        Set(ByVal Value As Short)
            m_web_port = Value
        End Set
    End Property

    Public Property web_hostA() As String
        Get
            Return m_web_hostA
        End Get
        Set(ByVal Value As String)
            m_web_hostA = Value
        End Set
    End Property

    Public Property web_portA() As Short
        Get
            Return m_web_portA
        End Get
        Set(ByVal Value As Short)
            m_web_portA = Value
        End Set
    End Property

    Public Property web_hostB() As String
        Get
            Return m_web_hostB
        End Get
        Set(ByVal Value As String)
            m_web_hostB = Value
        End Set
    End Property

    Public Property web_portB() As Short
        Get
            Return m_web_portB
        End Get
        Set(ByVal Value As Short)
            m_web_portB = Value
        End Set
    End Property

    Public Property login_time() As DateTime
        Get
            Return m_login_time
        End Get
        Set(ByVal Value As DateTime)
            m_login_time = Value
        End Set
    End Property

    Public Property web_name() As String
        Get
            Return m_web_name
        End Get
        Set(ByVal Value As String)
            m_web_name = Value
        End Set
    End Property

    Public Property web_path() As String
        Get
            Return m_web_path
        End Get
        Set(ByVal Value As String)
            m_web_path = Value
        End Set
    End Property

    Public Property relative_path() As String
        Get
            Return m_relative_path
        End Get
        Set(ByVal Value As String)
            m_relative_path = Value
        End Set
    End Property

    Public Property max_login_hours() As Integer
        Get
            Return m_max_login_hours
        End Get
        Set(ByVal Value As Integer)
            m_max_login_hours = Value
        End Set
    End Property

    Public Property proxy() As Boolean
        Get
            Return m_proxy
        End Get
        Set(ByVal Value As Boolean)
            m_proxy = Value
        End Set
    End Property

    Public ReadOnly Property Cursor() As Cursor
        Get
            Cursor = Cursor
        End Get
    End Property

#End Region

#Region " GRIND "



    ''' <summary>
    ''' Leaves every field at its default. LiveUpdate or LoginFromWeb must fill host, port and
    ''' credentials before any request method is called.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds a ready session from known values. logintime starts the expiry window, so passing an
    ''' old time makes the request methods end the program on their first call.
    ''' </summary>
    Public Sub New(ByVal web_host As String, ByVal web_port As Short, ByVal account As String, ByVal password As String, ByVal logintime As DateTime)

        m_web_host = web_host
        m_web_port = web_port
        m_account = account
        m_password = password
        m_login_time = logintime
        m_proxy = False

    End Sub

    Private Sub AutoLogon()
        Dim tcp As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Parse("127.0.0.1"), 56466)
        ' Waits until at least one credential is set; the loop keeps going only while both are
        ' still Nothing.
        While m_account Is Nothing And m_password Is Nothing
            Thread.Sleep(1000)
        End While

        ' Start fails while the port is held, for example by a copy that is already running, so it
        ' retries once a second. The GoTo lands at the end of the loop body to begin the next
        ' pass, and Exit While leaves once the listener is up.
        While True
            Try
                tcp.Start()
            Catch ex As Exception
                Thread.Sleep(1000)
                GoTo TRYAGAIN
            End Try
            Exit While
TRYAGAIN:
        End While

        ' Serves connections forever: each one receives "account;password" as ASCII and is then
        ' closed. Errors on a single connection are dropped so the loop keeps accepting.
        While True
            Try
                Dim s As System.Net.Sockets.Socket = tcp.AcceptSocket
                ' LiveUpdate parses this reply by splitting on ";", trimming the account and
                ' removing NUL characters from the password.
                s.Send(System.Text.Encoding.ASCII.GetBytes(m_account & ";" & m_password))
                s.Close()
            Catch ex As Exception

            End Try
        End While
    End Sub

    ''' <summary>
    ''' Fetches proxy settings for this server's Parsley URL. A failure is only reported in a
    ''' message box, and execution carries on with the caller's next step.
    ''' </summary>
    Public Sub SetProxy()
        Try
            GetProxy.GetDynamicProxy(String.Format("http://{0}:{1}/Parsley", m_web_host, m_web_port), True)
        Catch ex As Exception
            MsgBox("Error while retrieving proxy settings: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Browser-launch login. It decodes the credentials passed on the command line, checks their
    ''' age, the target program and the local clock, and then confirms that the server accepts them.
    ''' It returns "OK", an "ERR - ..." string or the server's own error reply; some failures end
    ''' the process instead of returning.
    ''' </summary>
    Public Function LoginFromWeb(Optional ByVal AppName As String = "") As String
        Dim args() As String
        Dim sz As String
        Dim sParms As String
        'retrieve query string 
        args = Environment.GetCommandLineArgs()
        ' Takes the text after the first "?" and before the first "#" of the first argument, so
        ' that argument must contain a "?".
        args = Split(args(1), "?")
        args = Split(args(1), "#")
        ' After HexToAsc, the first six characters are the key handed to Crypto.f and the rest is
        ' the body. This is the same key-then-body layout that the request methods build.
        sz = Crypto.HexToAsc(args(0))
        sParms = Crypto.f(sz.Substring(0, 6), False, sz.Substring(6))

        ' Expects at least six comma-separated fields, in the order host, port, account, password,
        ' login time, program name. CShort and CDate throw on a malformed port or time.
        args = sParms.Split(",")
        m_web_host = CStr(args(0))
        m_web_port = CShort(args(1))
        m_account = CStr(args(2))
        m_password = CStr(args(3))
        m_login_time = CDate(args(4))
        m_web_name = CStr(args(5))

        ' Uses a fixed 24-hour limit here rather than m_max_login_hours. Credentials issued 24 or
        ' more hours ago are rejected before any network call.
        If DateDiff(DateInterval.Hour, m_login_time, Now) >= 24 Then
            Return "ERR - Login credentials are more than 24 hours old, log in again!"
        End If

        ' The credentials must be for this program. They are rejected only when web_name matches
        ' neither this assembly's name plus ".exe" nor AppName plus ".exe", compared
        ' case-insensitively. For example, an assembly named Viewer accepts web_name "VIEWER.EXE".
        sz = Reflection.Assembly.GetExecutingAssembly().GetName.Name.ToString & ".exe"
        If sz.ToLower <> web_name.ToLower And AppName.ToLower & ".exe" <> web_name.ToLower Then

            Return "ERR - Login credentials are incorrect, log in again!"
        End If

        'check date within 5 minutes of server's time
        SetProxy()
        Dim serverTime As Date
        Try
            ' On failure Parsley returns its error text, which CDate cannot convert. An
            ' unreachable server therefore lands in this Catch and ends the process.
            serverTime = CDate(Parsley)
        Catch ex As Exception
            MsgBox("Unable to get time from server (" & m_web_host & ":" & CStr(m_web_port) & "), cannot proceed!", MsgBoxStyle.Critical)
            Application.Exit()
            End
        End Try
        ' Allows at most five minutes of skew, compared in UTC. With a server time of 12:00, a
        ' local time of 12:05 is accepted but 12:06 ends the program.
        If Math.Abs(DateDiff(DateInterval.Minute, serverTime.ToUniversalTime, Now.ToUniversalTime)) > 5 Then
            MsgBox("Your computer's time if off by more than 5 minutes.  You must adjust your time to match the server time which is currently " & serverTime & " before you can proceed.", MsgBoxStyle.Critical)
            End
        End If

        ' Sends "time" without throwing so that an error comes back as text. Any reply shorter
        ' than three characters, or starting with ERR in any case, is passed back to the caller.
        Dim ver As String = GetCommand("time", False)
        If ver.Length < 3 OrElse ver.Substring(0, 3).ToUpper() = "ERR" Then
            Return ver
        End If

        'write to program_log
        Me.ProgramLog()

        Return "OK"
    End Function

    ''' <summary>
    ''' Decides whether a failed call should be retried. It returns False unless the message
    ''' contains the connection-failure text and both alternate hosts are configured. Otherwise the
    ''' user chooses Yes to retry the same server, No to swap m_web_host and m_web_port to the other
    ''' server, or Cancel to exit; after Yes or No it returns True and the caller retries with the
    ''' current host.
    ''' </summary>
    Private Function GeminiAsk(ByVal ErrorMessage As String) As Boolean
        Dim mesg As String

        'first find out if the error is a failure to connect to server last called
        If ErrorMessage.IndexOf("Unable to connect to the remote server") = -1 Then Return False

        'did the user fail to set up Server A and Server B options?  If so, exit
        If m_web_hostA Is Nothing OrElse m_web_hostB Is Nothing Then Return False

        'start with server that failed to communicate, then go to other one.
        mesg = ""
        ' A current host equal to A is reported as A. Any other value is treated as B, so choosing
        ' No then switches to A.
        If m_web_host = m_web_hostA Then
            mesg = "Cannot communicate with Server A (" & m_web_hostA & ":" & CStr(m_web_portA) & ")!" & Chr(13) & Chr(13)
            mesg &= "Click YES to retry Server A, NO to switch to Server B (" & m_web_hostB & ":" & CStr(m_web_portB) & "), or CANCEL to exit the program"
        Else
            mesg = "Cannot communicate with Server B (" & m_web_hostB & ":" & CStr(m_web_portB) & ")!" & Chr(13) & Chr(13)
            mesg &= "Click YES to retry Server B, NO to switch to Server A (" & m_web_hostA & ":" & CStr(m_web_portA) & "), or CANCEL to exit the program"
        End If

        Select Case MsgBox(mesg, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Critical, "Failure to communicate with Lanletra Server")
            Case MsgBoxResult.Yes 'try again
            Case MsgBoxResult.No 'switch to other server
                If m_web_host = m_web_hostA Then
                    m_web_host = m_web_hostB
                    m_web_port = m_web_portB
                Else
                    m_web_host = m_web_hostA
                    m_web_port = m_web_portA

                End If
            Case MsgBoxResult.Cancel 'exit
                Application.Exit()
                End
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Fetches the server's Parsley resource as ASCII text, which LoginFromWeb and LiveUpdate
    ''' convert with CDate as the server time. Each round makes up to five GET attempts one second
    ''' apart, and after a failing round GeminiAsk may start another round. A final failure is shown
    ''' in a message box and its "ERR - ..." text is returned.
    ''' </summary>
    Public Function Parsley() As String
        Dim cursor_temp As Cursor = Cursor.Current
        Dim sz As String
        Dim bin() As Byte
        Cursor.Current = Cursors.WaitCursor

        Dim client As New Net.WebClient
        client.Headers.Add("Cache-Control", "no-cache")
        If proxy Then client.Headers.Add("Proxy", "Gemini")
        sz = ""

        ' On success sz is "", so GeminiAsk finds no connection-failure text and returns False,
        ' which ends the loop. After five failures sz holds only the last exception's message.
        Do
            For i As Integer = 1 To 5 'retry five times in case of any problems communicating
                sz = ""
                Try
                    bin = client.DownloadData(String.Format("http://{0}:{1}/Parsley", m_web_host, m_web_port))
                Catch ex As Exception
                    sz = "ERR - " & ex.Message
                End Try
                If sz.StartsWith("ERR -") = False Then Exit For
                Thread.Sleep(1000)
            Next
        Loop While GeminiAsk(sz) = True

        ' bin is read only when the last attempt succeeded, because any caught exception leaves
        ' the ERR prefix in sz.
        If sz.StartsWith("ERR -") Then
            MsgBox(sz, MsgBoxStyle.Critical)
        Else
            sz = System.Text.Encoding.ASCII.GetString(bin)
        End If

        client.Dispose()
        Cursor.Current = cursor_temp

        Return sz
    End Function

    ''' <summary>
    ''' Same retry logic as Parsley, but a final failure is returned as "ERR - ..." text without
    ''' showing a message box.
    ''' </summary>
    Public Function Parsley_OLD() As String
        Dim cursor_temp As Cursor = Cursor.Current
        Dim bin() As Byte
        Cursor.Current = Cursors.WaitCursor

        Dim client As New Net.WebClient

        client.Headers.Add("Cache-Control", "no-cache")
        If proxy Then client.Headers.Add("Proxy", "Gemini")

        Dim sz As String = ""

        Do
            For i As Integer = 1 To 5 'retry five times in case of any problems communicating
                sz = ""
                Try
                    bin = client.DownloadData(String.Format("http://{0}:{1}/Parsley", m_web_host, m_web_port))
                Catch ex As Exception
                    sz = "ERR - " & ex.Message
                End Try
                If sz.StartsWith("ERR -") = False Then Exit For
                Thread.Sleep(1000)
            Next
        Loop While GeminiAsk(sz) = True

        If sz.StartsWith("ERR -") = False Then sz = System.Text.Encoding.ASCII.GetString(bin)

        client.Dispose()
        Cursor.Current = cursor_temp

        Return sz
    End Function

    ''' <summary>
    ''' Sends the "time" command and returns the server's reply as ASCII text. A transport failure
    ''' that is not retried comes back as an "ERR - ..." string rather than an exception. The
    ''' program ends if the session has expired.
    ''' </summary>
    Public Function LanletraGetTime() As String
        If DateDiff(DateInterval.Hour, m_login_time, Now) >= m_max_login_hours Then
            MsgBox("Login credentials have expired, please log in again!", MsgBoxStyle.Critical)
            End
        End If

        Dim cursor_temp As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        Dim bin() As Byte, sz As String = "", key As String

        key = Crypto.Password(6)
        ' Request body: the key, followed by Crypto.f applied with that key to "<UTC time>
        ' GMT;account;password;command". The other request methods build the same layout and
        ' differ only in the command part.
        sz = key & Crypto.f(key, True, Now.ToUniversalTime.ToString & " GMT;" & m_account & ";" & m_password & ";time")

        Dim client As New Net.WebClient

        client.Headers.Add("Cache-Control", "no-cache")
        If proxy Then client.Headers.Add("Proxy", "Gemini")

' The URL is rebuilt on each pass, so a retry after GeminiAsk has switched servers goes to the new
' host.
RETRY:
        Try
            bin = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", m_web_host, m_web_port), "POST", System.Text.Encoding.ASCII.GetBytes(sz))
        Catch ex As Exception
            If GeminiAsk(ex.Message) = True Then GoTo RETRY
            sz = "ERR - " & ex.Message
            GoTo exit_sub
        End Try

        sz = System.Text.Encoding.ASCII.GetString(bin)

exit_sub:
        client.Dispose()
        Cursor.Current = cursor_temp

        Return sz
    End Function

    ''' <summary>
    ''' Same as LanletraGetTime but with a command supplied by the caller. LiveUpdate calls it with
    ''' "getver;" plus the relative path and file name, then compares the reply with the assembly
    ''' version string.
    ''' </summary>
    Public Function GetVer(ByVal request As String) As String

        If DateDiff(DateInterval.Hour, m_login_time, Now) >= m_max_login_hours Then
            MsgBox("Login credentials have expired, please log in again!", MsgBoxStyle.Critical)
            End
        End If

        Dim cursor_temp As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        Dim bin() As Byte, sz As String = "", key As String

        key = Crypto.Password(6)
        sz = key & Crypto.f(key, True, Now.ToUniversalTime.ToString & " GMT;" & m_account & ";" & m_password & ";" & request)

        Dim client As New Net.WebClient
        client.Headers.Add("Cache-Control", "no-cache")
        If proxy Then client.Headers.Add("Proxy", "Gemini")
RETRY:
        Try
            bin = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", m_web_host, m_web_port), "POST", System.Text.Encoding.ASCII.GetBytes(sz))
        Catch ex As Exception
            If GeminiAsk(ex.Message) = True Then GoTo RETRY
            sz = "ERR - " & ex.Message
            GoTo exit_sub
        End Try

        sz = System.Text.Encoding.ASCII.GetString(bin)

exit_sub:
        client.Dispose()
        Cursor.Current = cursor_temp
        Return sz
    End Function

    ''' <summary>
    ''' General command call. It asks for deflate, inflates the reply when the server says it used
    ''' deflate, and throws when the reply starts with ERR unless bThrowExceptionOnERR is False. A
    ''' transport failure is returned as "ERR - ..." text whatever the flag says.
    ''' </summary>
    Public Function GetCommand(ByVal request As String, Optional ByVal bThrowExceptionOnERR As Boolean = True) As String

        If DateDiff(DateInterval.Hour, m_login_time, Now) >= m_max_login_hours Then
            MsgBox("Login credentials have expired, please log in again!", MsgBoxStyle.Critical)
            End
        End If

        Dim cursor_temp As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        Dim bin() As Byte, sz As String = "", key As String

        key = Crypto.Password(6)
        ' DateTime.UtcNow gives the same instant as the Now.ToUniversalTime used by the other
        ' request builders.
        sz = key & Crypto.f(key, True, DateTime.UtcNow().ToString() & " GMT;" & m_account & ";" & m_password & ";" & request)

        Dim client As New Net.WebClient

        client.Headers.Add("Cache-Control", "no-cache")
        client.Headers.Add("Accept-Encoding", "deflate")
        If proxy Then client.Headers.Add("Proxy", "Gemini")
RETRY:
        Try
            bin = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", m_web_host, m_web_port), "POST", System.Text.Encoding.ASCII.GetBytes(sz))
        Catch ex As Exception
            If GeminiAsk(ex.Message) = True Then GoTo RETRY
            sz = "ERR - " & ex.Message
            GoTo exit_sub
        End Try

        'check if deflate was returned
        Dim compress As Boolean = False
        Dim wc As System.Net.WebHeaderCollection = client.ResponseHeaders
        Dim i As Integer

        ' Header names and values are compared in lower case, so "Content-Encoding: DEFLATE" also
        ' selects the inflate path.
        For i = 0 To wc.Count - 1
            If wc.GetKey(i).ToLower = "content-encoding" AndAlso wc.Get(i).ToLower = "deflate" Then
                compress = True
                Exit For
            End If
        Next

        If (compress = False) Then
            ' Uncompressed replies are decoded as ASCII; compressed ones go through StreamReader
            ' with its default decoding.
            sz = System.Text.Encoding.ASCII.GetString(bin)
        Else
            'If deflate was returned, unzip
            Dim compressStream As MemoryStream = New MemoryStream(bin)
            Dim decript As New decompression.decompression_stream(compressStream)
            Dim stream As New System.IO.StreamReader(decript)

            sz = stream.ReadToEnd().ToString()
            stream.Close()
            decript.Close()
            compressStream.Close()
        End If

        ' The cursor and client are released before throwing, because the throw skips the cleanup
        ' at exit_sub.
        If (sz.StartsWith("ERR")) Then
            If (bThrowExceptionOnERR) Then
                client.Dispose()
                Cursor.Current = cursor_temp
                Throw New Exception(sz)
            End If
        End If

exit_sub:
        client.Dispose()
        Cursor.Current = cursor_temp
        Return sz
    End Function

    ''' <summary>
    ''' Runs a SQL request, with "sqlds;" or, when asBulk is set, "sqlbulk;" placed before the
    ''' request text, and loads the XML reply, schema included, into a DataSet. Every failure except
    ''' XML parsing is thrown. An unparseable reply makes the method return Nothing, so callers must
    ''' test for it.
    ''' </summary>
    Public Function GetSqlDs(ByVal request As String, Optional ByVal asBulk As Boolean = False) As DataSet
        If DateDiff(DateInterval.Hour, m_login_time, Now) >= m_max_login_hours Then
            MsgBox("Login credentials have expired, please log in again!", MsgBoxStyle.Critical)
            End
        End If

        Dim cursor_temp As Cursor
        Dim xml As XmlTextReader
        Dim input As StringReader
        Dim compress As Boolean = False
        Dim bin() As Byte
        Dim compressStream As MemoryStream
        Dim decompression As decompression.decompression_stream
        Dim sz As String
        Dim key As String
        Dim ds As DataSet = New DataSet

        cursor_temp = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        sz = ""
        key = Crypto.Password(6)
        sz = key & Crypto.f(key, True, Now.ToUniversalTime.ToString & " GMT;" & m_account & ";" & m_password & ";" & IIf(asBulk, "sqlbulk;", "sqlds;") & request)
        Dim client As New Net.WebClient
        client.Headers.Add("Cache-Control", "no-cache")
        client.Headers.Add("Accept-Encoding", "deflate")
        If proxy Then client.Headers.Add("Proxy", "Gemini")
RETRY:
        Try
            ' Unlike GetCommand, a transport failure that GeminiAsk does not retry is thrown here.
            bin = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", m_web_host, m_web_port), "POST", System.Text.Encoding.ASCII.GetBytes(sz))
        Catch ex As Exception
            If GeminiAsk(ex.Message) = True Then GoTo RETRY
            sz = "ERR - " & ex.Message
            client.Dispose()
            Cursor.Current = cursor_temp
            Throw New Exception(sz)
        End Try

        'check if deflate was returned
        Dim wc As System.Net.WebHeaderCollection = client.ResponseHeaders
        Dim i As Integer
        For i = 0 To wc.Count - 1
            If wc.GetKey(i).ToLower = "content-encoding" AndAlso wc.Get(i).ToLower = "deflate" Then
                compress = True
                Exit For
            End If
        Next

        If (compress = False) Then
            sz = System.Text.Encoding.ASCII.GetString(bin)
            If sz.StartsWith("ERR") Then
                client.Dispose()
                Cursor.Current = cursor_temp
                Throw New Exception(sz)
            End If

            input = New StringReader(sz)
            xml = New XmlTextReader(input)
        Else
            'If deflate was returned, unzip
            compressStream = New MemoryStream(bin)
            decompression = New decompression.decompression_stream(compressStream)

            ' Only the first 1024 inflated bytes are read to look for an ERR reply, rather than
            ' inflating the whole data set as text.
            Dim aa() As Byte = decompression.readupto(1024)
            sz = System.Text.Encoding.ASCII.GetString(aa)
            If sz.StartsWith("ERR") Then
                client.Dispose()
                Cursor.Current = cursor_temp
                Throw New Exception(sz)
            End If

            decompression.Close()
            compressStream.Close()

            ' The check above consumed part of the stream. A fresh MemoryStream and inflater over
            ' the same bytes let the XML reader start from the beginning.
            compressStream = New MemoryStream(bin)
            decompression = New decompression.decompression_stream(compressStream)

            xml = New XmlTextReader(decompression)
        End If
        Try
            ' ReadSchema applies any inline schema in the reply, so table and column definitions
            ' come from the server.
            ds.ReadXml(xml, System.Data.XmlReadMode.ReadSchema)
        Catch ex As Exception
            ds = Nothing
        End Try

        ' Closes whichever reader chain was built, as chosen by the compress flag.
        If (compress = False) Then
            input.Close() 'this will free bin for garbage collection
        Else
            decompression.Close()
            compressStream.Close()
        End If

        client.Dispose()
        Cursor.Current = cursor_temp
        Return ds
    End Function

    ''' <summary>
    ''' Writes szText to a new file named XML_&lt;yyyy-MM-dd&gt;_&lt;ticks&gt;.TXT in the current
    ''' working directory. The tick count makes each call's file name differ. Any I/O failure
    ''' returns False instead of throwing, and szText is not changed even though it is passed ByRef.
    ''' </summary>
    Public Shared Function WriteLog(ByRef szText As String) As Boolean

        ' Write the log text.
        Dim LogFileName As String
        Dim srLogFile As StreamWriter
        Dim CurDate As DateTime
        CurDate = Now()
        LogFileName = String.Format("XML_{0}_{1}.TXT", CurDate.ToString("yyyy-MM-dd"), CurDate.Ticks.ToString())
        Try
            srLogFile = New StreamWriter(LogFileName, False)
            srLogFile.Write(szText)
            srLogFile.Close()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Works like GetSqlDs with the "sqlcrypto;" command, but the reply body is itself
    ''' key-prefixed. After inflating and the ERR check, its first six characters are the key passed
    ''' to Crypto.f with False, and the rest is turned into the XML text. Unparseable XML returns
    ''' Nothing; every other failure throws.
    ''' </summary>
    Public Function GetSqlCrypto(ByVal request As String) As DataSet
        Dim cursor_temp As Cursor
        Dim xml As XmlTextReader
        Dim input As StringReader
        Dim compress As Boolean = False
        Dim bin() As Byte
        Dim compressStream As MemoryStream
        Dim decompression As decompression.decompression_stream
        Dim sz As String
        Dim key As String
        Dim ds As DataSet = New DataSet

        If DateDiff(DateInterval.Hour, m_login_time, Now) >= m_max_login_hours Then
            MsgBox("Login credentials have expired, please log in again!", MsgBoxStyle.Critical)
            End
        End If

        cursor_temp = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        sz = ""
        key = Crypto.Password(6)
        sz = key & Crypto.f(key, True, Now.ToUniversalTime.ToString & " GMT;" & m_account & ";" & m_password & ";sqlcrypto;" & request)
        Dim client As New Net.WebClient
        client.Headers.Add("Cache-Control", "no-cache")
        client.Headers.Add("Accept-Encoding", "deflate")
        If proxy Then client.Headers.Add("Proxy", "Gemini")
RETRY:
        Try
            bin = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", m_web_host, m_web_port), "POST", System.Text.Encoding.ASCII.GetBytes(sz))
        Catch ex As Exception
            If GeminiAsk(ex.Message) = True Then GoTo RETRY
            client.Dispose()
            Cursor.Current = cursor_temp
            Throw New Exception("ERR - " & ex.Message)
        End Try

        'check if deflate was returned
        Dim wc As System.Net.WebHeaderCollection = client.ResponseHeaders
        Dim i As Integer
        For i = 0 To wc.Count - 1
            If wc.GetKey(i).ToLower = "content-encoding" AndAlso wc.Get(i).ToLower = "deflate" Then
                compress = True
                Exit For
            End If
        Next

        If (compress = False) Then
            sz = System.Text.Encoding.ASCII.GetString(bin)
            If sz.StartsWith("ERR") Then
                client.Dispose()
                Cursor.Current = cursor_temp
                Throw New Exception(sz)
            End If

            ' A reply shorter than six characters makes Substring throw here.
            sz = Crypto.f(sz.Substring(0, 6), False, sz.Substring(6))
            input = New StringReader(sz)
            xml = New XmlTextReader(input)
        Else
            'If deflate was returned, unzip
            compressStream = New MemoryStream(bin)
            decompression = New decompression.decompression_stream(compressStream)

            ' Unlike GetSqlDs, the whole reply is read as text, because Crypto.f needs the
            ' complete string before XML parsing can begin.
            Dim rdr As New StreamReader(decompression)
            sz = rdr.ReadToEnd()

            If sz.StartsWith("ERR") Then
                client.Dispose()
                Cursor.Current = cursor_temp
                Throw New Exception(sz)
            End If
            sz = Crypto.f(sz.Substring(0, 6), False, sz.Substring(6))

            input = New StringReader(sz)
            xml = New XmlTextReader(input)
        End If
        Try
            ds.ReadXml(xml, System.Data.XmlReadMode.ReadSchema)
        Catch ex As Exception
            ds = Nothing
        End Try

        If (compress = False) Then
            input.Close() 'this will free bin for garbage collection
        Else
            decompression.Close()
            compressStream.Close()
        End If
        client.Dispose()
        Cursor.Current = cursor_temp
        Return ds
    End Function

    ''' <summary>
    ''' Asks the server for a zoomed map of the given place, sized to the picture box, then loads
    ''' the returned image into map and fills mapcoords with its bounds. It returns "OK" on success
    ''' or on an empty reply, the first field of a non-OK reply, or an "ERR - ..." string on a
    ''' transport failure. Server ERR replies are thrown.
    ''' </summary>
    Public Function QuickMapZoom(ByVal state As String, ByVal county As String, ByVal lat As Double, ByVal lon As Double, ByVal altitude As String, ByRef map As PictureBox, ByRef mapcoords As PolyMap.MapCoordinates) As String

        If DateDiff(DateInterval.Hour, m_login_time, Now) >= m_max_login_hours Then
            MsgBox("Login credentials have expired, please log in again!", MsgBoxStyle.Critical)
            End
        End If

        Dim cursor_temp As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        Dim bin() As Byte, sz As String = "", key As String

        key = Crypto.Password(6)
        ' Latitude and longitude are formatted with the invariant culture, so the server always
        ' sees "." as the decimal separator whatever the user's locale.
        sz = key & Crypto.f(key, True, DateTime.UtcNow.ToString & " GMT;" & m_account & ";" & m_password & ";QMcmd;zoom;" & _
            CStr(map.Width) & ";" & CStr(map.Height) & ";" & state & ";" & county & ";" & lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ";" & lon.ToString(System.Globalization.CultureInfo.InvariantCulture) & ";" & _
            altitude)

        Dim client As New Net.WebClient
        client.Headers.Add("Cache-Control", "no-cache")
        client.Headers.Add("Accept-Encoding", "deflate")
        If proxy Then client.Headers.Add("Proxy", "Gemini")
RETRY:
        Try
            bin = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", m_web_host, m_web_port), "POST", System.Text.Encoding.ASCII.GetBytes(sz))
        Catch ex As Exception
            If GeminiAsk(ex.Message) = True Then GoTo RETRY
            sz = "ERR - " & ex.Message
            GoTo esc
        End Try

        'check if deflate was returned
        Dim compress As Boolean = False
        Dim wc As System.Net.WebHeaderCollection = client.ResponseHeaders
        For i As Integer = 0 To wc.Count - 1
            If wc.GetKey(i).ToLower = "content-encoding" AndAlso wc.Get(i).ToLower = "deflate" Then
                compress = True
                Exit For
            End If
        Next

        If (compress = False) Then
            sz = System.Text.Encoding.ASCII.GetString(bin)
        Else
            'If deflate was returned, unzip
            Dim compressStream As MemoryStream = New MemoryStream(bin)
            Dim decript As New decompression.decompression_stream(compressStream)
            Dim stream As New System.IO.StreamReader(decript)

            sz = stream.ReadToEnd().ToString()
            stream.Close()
            decript.Close()
            compressStream.Close()
        End If

        If (sz.StartsWith("ERR")) Then
            client.Dispose()
            Cursor.Current = cursor_temp
            Throw New Exception(sz)
        End If

        'expecting msg = "OK;/newtinweb/maps/lanletra/map_zoomed_wd500_ht500_TX_ward_37_-97.jpg;38.0393,33.3200,-97.8671,-93.2117"
        If sz.Trim.Length <= 0 Then GoTo exit_sub

        Dim msg() As String = sz.Split(";")
        ' A first field other than "OK" is returned to the caller unchanged, and map and mapcoords
        ' are left untouched.
        If msg(0) <> "OK" Then
            sz = msg(0)
            GoTo esc
        End If

        Try
            ' The image is fetched with a plain GET that carries only Cache-Control. A connection
            ' failure here jumps back to RETRY, which posts the zoom request again before
            ' downloading.
            client.Headers.Clear()
            client.Headers.Add("Cache-Control", "no-cache")
            map.Image = Image.FromStream(New MemoryStream(client.DownloadData(String.Format("http://{0}:{1}{2}", m_web_host, m_web_port, msg(1)))))
        Catch ex As Exception
            If GeminiAsk(ex.Message) = True Then GoTo RETRY
            sz = "ERR - " & ex.Message
            GoTo esc
        End Try

        ' The third field is "top,bottom,left,right". With the sample reply above this gives Top
        ' 38.0393, Bottom 33.3200, Left -97.8671 and Right -93.2117.
        msg = msg(2).Split(",")
        mapcoords.Top = Double.Parse(msg(0), System.Globalization.CultureInfo.InvariantCulture)
        mapcoords.Bottom = Double.Parse(msg(1), System.Globalization.CultureInfo.InvariantCulture)
        mapcoords.Left = Double.Parse(msg(2), System.Globalization.CultureInfo.InvariantCulture)
        mapcoords.Right = Double.Parse(msg(3), System.Globalization.CultureInfo.InvariantCulture)
        ' The ratios are computed after the four bounds are set, by dividing mapcoords' Width and
        ' Height by the picture box size in pixels.
        mapcoords.XtoLon = mapcoords.Width / map.Width
        mapcoords.YtoLat = mapcoords.Height / map.Height

exit_sub:
        ' Reached both after a full update and when the reply was blank, so "OK" does not prove
        ' that the map changed.
        sz = "OK"

esc:
        client.Dispose()
        Cursor.Current = cursor_temp
        Return sz
    End Function

    ''' <summary>
    ''' Downloads a server path and returns the body as text, inflating deflate replies. page is
    ''' appended straight after the port, so it should begin with "/". No failover prompt is
    ''' offered: a transport failure returns "ERR - ..." text and an ERR body is thrown.
    ''' </summary>
    Public Function GetPage(ByVal page As String) As String
        If DateDiff(DateInterval.Hour, m_login_time, Now) >= m_max_login_hours Then
            MsgBox("Login credentials have expired, please log in again!", MsgBoxStyle.Critical)
            End
        End If

        Dim cursor_temp As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        Dim bin() As Byte, msg As String

        Dim client As New Net.WebClient
        client.Headers.Add("Cache-Control", "no-cache")
        client.Headers.Add("Accept-Encoding", "deflate")
        If proxy Then client.Headers.Add("Proxy", "Gemini")

        msg = ""
        Try
            bin = client.DownloadData(String.Format("http://{0}:{1}{2}", m_web_host, m_web_port, page))
        Catch ex As Exception
            msg = "ERR - " & ex.Message
            GoTo exit_sub
        End Try

        'check if deflate was returned
        Dim compress As Boolean = False
        Dim wc As System.Net.WebHeaderCollection = client.ResponseHeaders
        Dim i As Integer
        For i = 0 To wc.Count - 1
            If wc.GetKey(i).ToLower = "content-encoding" AndAlso wc.Get(i).ToLower = "deflate" Then
                compress = True
                Exit For
            End If
        Next

        If (compress = False) Then
            msg = System.Text.Encoding.ASCII.GetString(bin)
        Else
            'If deflate was returned, unzip
            Dim compressStream As MemoryStream = New MemoryStream(bin)
            Dim decript As New decompression.decompression_stream(compressStream)
            Dim stream As New System.IO.StreamReader(decript)

            msg = stream.ReadToEnd().ToString()
            stream.Close()
            decript.Close()
            compressStream.Close()
        End If

        If (msg.StartsWith("ERR")) Then
            client.Dispose()
            Cursor.Current = cursor_temp
            Throw New Exception(msg)
        End If

exit_sub:

        client.Dispose()
        Cursor.Current = cursor_temp
        Return msg
    End Function


    ''' <summary>
    ''' Posts request, without the key wrapping, to m_web_path plus napUrl with a Basic
    ''' Authorization header and returns the reply text. An empty or blank reply becomes "ERR - No
    ''' response from server!", an ERR reply is thrown, and a transport failure comes back as "ERR -
    ''' ..." text. Only LiveUpdate sets m_web_path.
    ''' </summary>
    Public Function GetNap(ByVal napUrl As String, ByVal request As String) As String
        If DateDiff(DateInterval.Hour, m_login_time, Now) >= m_max_login_hours Then
            MsgBox("Login credentials have expired, please log in again!", MsgBoxStyle.Critical)
            End
        End If

        Dim cursor_temp As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        Dim user As String

        user = String.Format("{0}:{1}", m_account, m_password)

        ' Each character becomes one byte through Asc before Base64 encoding. For example, account
        ' "ab" and password "c" give "ab:c", bytes 97 98 58 99 and key "YWI6Yw==".
        Dim b(user.Length - 1) As Byte
        For i As Integer = 0 To user.Length - 1
            b(i) = Asc(user.Substring(i, 1))
        Next
        Dim key As String = Convert.ToBase64String(b)

        Dim bin() As Byte, msg As String, napReq As String

        msg = ""
        napReq = request

        Dim client As New Net.WebClient
        client.Headers.Add("Cache-Control", "no-cache")
        client.Headers.Add("Accept-Encoding", "deflate")
        ' The single-string Add overload splits "Authorization: Basic ..." at the colon into
        ' header name and value.
        client.Headers.Add(String.Format("Authorization: Basic {0}", key))
        If proxy Then client.Headers.Add("Proxy", "Gemini")

RETRY:
        Try
            bin = client.UploadData(String.Format("{0}{1}", m_web_path, napUrl), "POST", System.Text.Encoding.ASCII.GetBytes(request))
        Catch ex As Exception
            If GeminiAsk(ex.Message) = True Then GoTo RETRY
            msg = "ERR - " & ex.Message
            GoTo exit_sub
        End Try

        'check if deflate was returned
        Dim compress As Boolean = False
        Dim wc As System.Net.WebHeaderCollection = client.ResponseHeaders
        For i As Integer = 0 To wc.Count - 1
            If wc.GetKey(i).ToLower = "content-encoding" AndAlso wc.Get(i).ToLower = "deflate" Then
                compress = True
                Exit For
            End If
        Next

        If (compress = False) Then
            msg = System.Text.Encoding.ASCII.GetString(bin)
        Else
            'If deflate was returned, unzip
            Dim compressStream As MemoryStream = New MemoryStream(bin)
            Dim decript As New decompression.decompression_stream(compressStream)
            Dim stream As New System.IO.StreamReader(decript)

            msg = stream.ReadToEnd().ToString()
            stream.Close()
            decript.Close()
            compressStream.Close()
        End If

        If (msg.StartsWith("ERR")) Then
            client.Dispose()
            Cursor.Current = cursor_temp
            Throw New Exception(msg)
        End If

        If IsNothing(msg) OrElse msg.Trim.Length = 0 Then
            msg = "ERR - No response from server!"
        End If

exit_sub:

        client.Dispose()
        Cursor.Current = cursor_temp
        Return msg
    End Function

    ''' <summary>
    ''' Makes the same call as GetNap but returns the raw reply bytes and asks for no compression.
    ''' An ERR reply is thrown. After a transport failure that is not retried, bin was never
    ''' assigned and Nothing is returned.
    ''' </summary>
    Public Function GetNapByteArray(ByVal napUrl As String, ByVal request As String) As Byte()
        If DateDiff(DateInterval.Hour, m_login_time, Now) >= m_max_login_hours Then
            MsgBox("Login credentials have expired, please log in again!", MsgBoxStyle.Critical)
            End
        End If

        Dim cursor_temp As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        Dim bin() As Byte
        Dim sz, user, key As String

        user = String.Format("{0}:{1}", m_account, m_password)

        Dim b(user.Length - 1) As Byte
        For i As Integer = 0 To user.Length - 1
            b(i) = Asc(user.Substring(i, 1))
        Next
        key = Convert.ToBase64String(b)

        sz = ""

        Dim client As New Net.WebClient
        client.Headers.Add("Cache-Control", "no-cache")
        client.Headers.Add(String.Format("Authorization: Basic {0}", key))
        If proxy Then client.Headers.Add("Proxy", "Gemini")

RETRY:
        Try
            bin = client.UploadData(String.Format("{0}{1}", m_web_path, napUrl), "POST", System.Text.Encoding.ASCII.GetBytes(request))
        Catch ex As Exception
            If GeminiAsk(ex.Message) = True Then GoTo RETRY
            sz = "ERR - " & ex.Message
            GoTo exit_sub
        End Try

        ' The bytes are decoded only to test for an ERR prefix; the caller still receives the
        ' original array.
        sz = System.Text.Encoding.ASCII.GetString(bin)
        If (sz.StartsWith("ERR")) Then
            client.Dispose()
            Cursor.Current = cursor_temp
            Throw New Exception(sz)
        End If

        If IsNothing(sz) OrElse sz.Trim.Length = 0 Then
            sz = "ERR - No response from server!"
        End If

exit_sub:

        client.Dispose()
        Cursor.Current = cursor_temp
        Return bin
    End Function


#End Region


    ''' <summary>
    ''' Startup for a desktop launch. It reads or creates the .ini file next to the executable, lets
    ''' the user pick server A or B, checks the clock and obtains credentials. It then compares
    ''' versions and either returns "OK" or replaces the executable and restarts it. A launch with
    ''' arguments only sets m_web_path and returns "WEB". Many failures end the process.
    ''' </summary>
    Public Function LiveUpdate() As String
        Dim param() As String = Environment.GetCommandLineArgs
        Dim content() As String

        If param.Length > 1 Then 'started from a browser
            content = param(1).Split("?")
            ' Keeps everything up to and including the last "/" before the "?"; this becomes the
            ' base URL for GetNap.
            m_web_path = content(0).Substring(0, content(0).LastIndexOf("/") + 1)
            Return "WEB"
        End If

        ' For "C:\Apps\Viewer.exe" this gives path "C:\Apps\", dll_name "Viewer.exe" and info
        ' "Viewer.ini".
        Dim path As String = param(0).Substring(0, param(0).LastIndexOf("\") + 1)
        Dim dll_name As String = param(0).Substring(param(0).LastIndexOf("\") + 1)
        Dim re As String, info As String = dll_name.Substring(0, dll_name.LastIndexOf(".")) & ".ini"

        If File.Exists(path & info) = False Then
            m_web_host = InputBox("Path to application server" & vbCrLf & vbCrLf & _
                "(example: http://www.appserver.example/webapp)" & vbCrLf & vbCrLf & _
                "Note: do not enter a port number", _
                dll_name & " local setup")
            If m_web_host.Trim.Length = 0 Or m_web_host.ToLower.StartsWith("http://") = False Then
                MsgBox("Path to web application server must be specified!", MsgBoxStyle.Critical, dll_name & " local setup")
                End
            End If
            m_web_port = CShort(InputBox("Port for application server" & vbCrLf & "(example: 80 or 88 or 8000)", dll_name & " local setup", "80"))
            ' The new file is opened in append mode and then read back below like any existing
            ' file.
            Dim f As New StreamWriter(path & info, True)
            f.WriteLine("web_host=" & m_web_host)
            f.WriteLine("web_port=" & m_web_port)
            f.Close()
        End If

        Dim input As New StreamReader(path & info, True)
        While input.Peek >= 0
            re = input.ReadLine
            ' The whole line is lower-cased before splitting. Keys are therefore case-insensitive
            ' and host values are stored in lower case; unknown keys are ignored.
            content = re.ToLower.Split("=")
            If content(0).ToLower = "web_host" Then m_web_host = content(1)
            If content(0).ToLower = "web_port" Then m_web_port = CShort(content(1))
            If content(0).ToLower = "web_hosta" Then m_web_hostA = content(1)
            If content(0).ToLower = "web_porta" Then m_web_portA = CShort(content(1))
            If content(0).ToLower = "web_hostb" Then m_web_hostB = content(1)
            If content(0).ToLower = "web_portb" Then m_web_portB = CShort(content(1))
        End While
        input.Close()

        Try
            m_relative_path = m_web_host.Substring(m_web_host.IndexOf("/", 7))
            If Not m_relative_path.EndsWith("/") Then m_relative_path &= "/"
            m_web_host = m_web_host.Substring(0, m_web_host.IndexOf("/", 7)).Substring(7)
        Catch ex As Exception
            MsgBox("Unable to process " & path & info & ", check to make sure it is set up correctly!", MsgBoxStyle.Critical)
            Application.Exit()
            End
        End Try

        ' Built before the A/B choice, so m_web_path keeps the host from web_host even if another
        ' server is picked.
        m_web_path = String.Format("http://{0}:{1}{2}", m_web_host, m_web_port, m_relative_path)

        If m_web_hostA IsNot Nothing AndAlso m_web_hostB IsNot Nothing Then
            ' Shown only when both alternates are present in the file. Yes takes A, No takes B,
            ' and Cancel or closing the box exits.
            Select Case MsgBox("Click YES for Server A (" & m_web_hostA & ":" & CStr(m_web_portA) & ") or NO for Server B (" & m_web_hostB & ":" & CStr(m_web_portB) & ")", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "Select which Gemini Server to use")
                Case MsgBoxResult.Yes
                    m_web_host = m_web_hostA
                    m_web_port = m_web_portA
                Case MsgBoxResult.No
                    m_web_host = m_web_hostB
                    m_web_port = m_web_portB
                Case Else
                    Application.Exit()
                    End
            End Select
        End If

        SetProxy()
        Dim serverTime As Date
        Try
            serverTime = CDate(Parsley)
        Catch ex As Exception
            MsgBox("Unable to get time from server (" & m_web_host & ":" & CStr(m_web_port) & "), cannot proceed!", MsgBoxStyle.Critical)
            Application.Exit()
            End
        End Try
        ' Same five-minute UTC skew rule as LoginFromWeb.
        If Math.Abs(DateDiff(DateInterval.Minute, serverTime.ToUniversalTime, Now.ToUniversalTime)) > 5 Then
            MsgBox("Your computers' time if off by more than 5 minutes.  You must adjust your time to match the server time which is currently " & serverTime & " before you can proceed.", MsgBoxStyle.Critical)
            End
        End If

        ' Tries to borrow credentials from a copy that is already running AutoLogon. Any failure,
        ' such as nothing listening on the port, falls through to the logon dialog.
        Try
            Dim tcp As New Net.Sockets.TcpClient
            tcp.Connect("127.0.0.1", 56466)
            Dim sr As New StreamReader(tcp.GetStream)
            ' The 81-character buffer keeps NUL in unread slots, which is why Chr(0) is stripped
            ' from the password. A read of one character or fewer counts as no reply.
            Dim buff(80) As Char
            Dim nextChar As Integer = 0
            nextChar = sr.Read(buff, 0, 80)
            If nextChar > 1 Then
                content = Convert.ToString(New String(buff)).Split(";")
                m_account = content(0).Trim
                m_password = content(1).Replace(Chr(0), "")
                GoTo skip_manual_logon
            End If
        Catch ex As Exception

        End Try

request_account_and_password:
        ' Cancel ends the program. OK stores whatever was typed, even blanks, and the server check
        ' below decides whether it is accepted.
        If PasswordBox(dll_name & " Logon", m_account, m_password) = DialogResult.Cancel Then
            End
        End If
skip_manual_logon:

        Dim client_ver, server_ver, ss As String

        ' The session clock starts here, so the expiry window counts from this desktop logon
        ' attempt.
        m_login_time = Now
        client_ver = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
        server_ver = Me.GetVer("getver;" & m_relative_path & dll_name)
        ' An ERR reply, such as a rejected password, is shown and control returns to the dialog.
        ' This repeats until the server accepts or the user cancels.
        If (server_ver.StartsWith("ERR")) Then
            MsgBox(server_ver, MsgBoxStyle.Critical, dll_name & " logon error")
            GoTo request_account_and_password
        End If

        ' The versions must match exactly as strings. Any difference, whether older or newer,
        ' leads to the update prompt.
        If client_ver = server_ver Then
            'spawn thread for automatic logon
            thrAutoLogon = New Thread(AddressOf AutoLogon)
            thrAutoLogon.Name = "AutoLogon"
            thrAutoLogon.Start()

            Me.ProgramLog()
            Return "OK"
        End If

        ss = "This version (" & client_ver & ") of " & dll_name & " is different than the version ("
        ss &= server_ver & ") on the server." & vbCrLf & vbCrLf
        ss &= "Proceed with updating this software now?" & vbCrLf & vbCrLf
        ss &= "('YES' will start the update process, 'NO' will end the program)"
        If MsgBox(ss, MsgBoxStyle.YesNo, dll_name & " Liveupdate") = MsgBoxResult.No Then
            End
        End If

        Dim infoBox As New LanletraCommands.DisplayBox(dll_name & " Liveupdate", "Now Updating " & dll_name & ",please wait...")
        Thread.Sleep(1000)

        Dim client As New Net.WebClient
        client.Headers.Add("Cache-Control", "no-cache")
        ' Replacement order: download to .new, rename the running file to .old rather than
        ' deleting it, then move .new into its place.
        File.Delete(path & dll_name & ".new")
        Try
            client.DownloadFile(String.Format("http://{0}:{1}{2}{3}", m_web_host, m_web_port, m_relative_path, dll_name), path & dll_name & ".new")
        Catch ex As Exception
            infoBox.Dispose()
            MsgBox("Error while trying to download update, try again later.", MsgBoxStyle.Critical, dll_name & " Liveupdate error")
            Application.Exit()
            End
        End Try
        client.Dispose()

        File.Delete(path & dll_name & ".old")
        File.Move(path & dll_name, path & dll_name & ".old")
        File.Move(path & dll_name & ".new", path & dll_name)

        infoBox.Message = "Update succeeded, now restarting program..."
        Thread.Sleep(1000)
        infoBox.Dispose()

        ' Starts the new file without waiting for it, then ends this process.
        Shell(path & dll_name, AppWinStyle.NormalFocus, False, -1)
        End
    End Function

    ''' <summary>
    ''' Records this run in program_log through GetSqlDs. Every error, including ones GetSqlDs
    ''' throws, is swallowed so that logging never stops startup.
    ''' </summary>
    Private Sub ProgramLog()
        Dim ip As Net.IPAddress

        Try
            ip = Dns.Resolve(Dns.GetHostName).AddressList(0)
            ' Single quotes in the account are doubled before insertion, so O'Neil becomes
            ' O''Neil.
            GetSqlDs("insert into program_log (created,account,host,ip,program,revision) values(getdate(),'" & Replace(m_account, "'", "''") & "','" & Dns.GetHostName & "','" & ip.ToString & "','" & Application.ProductName & "','" & Application.ProductVersion & "')", False)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Makes sure DllName next to the executable matches the server's version, downloading it when
    ''' it is missing or different. A browser launch loads the assembly from the launch URL's folder
    ''' instead. Always returns Nothing.
    ''' </summary>
    Public Function GetDLL(ByVal DllName As String) As String
        Dim param() As String = Environment.GetCommandLineArgs
        Dim content() As String

        If param.Length > 1 Then 'started from a browser
            content = param(1).Split("?")
            Dim url_path As String = content(0).Substring(0, content(0).LastIndexOf("/") + 1)
            Reflection.Assembly.LoadFrom(String.Format(url_path & "/" & DllName, m_web_host, m_web_port))
            Return Nothing
        End If

        Dim path As String = param(0).Substring(0, param(0).LastIndexOf("\") + 1)
        Dim dll_name As String = param(0).Substring(param(0).LastIndexOf("\") + 1)
        Dim info As String = dll_name.Substring(0, dll_name.LastIndexOf(".")) & ".ini"

        Dim ver As String = ""
        Dim new_ver As String = ""
        If System.IO.File.Exists(path & DllName) = True Then
            ver = System.Diagnostics.FileVersionInfo.GetVersionInfo(path & DllName).ProductVersion
            ' GetCommand is called with throwing enabled, so an ERR reply aborts this method with
            ' an exception. The file's ProductVersion and the server reply are compared as
            ' strings.
            new_ver = GetCommand("getver;" & m_relative_path & DllName, True)
        End If

        If System.IO.File.Exists(path & DllName) = False OrElse ver <> new_ver Then
            Dim infoBox As New LanletraCommands.DisplayBox(dll_name & " DLLupdate", "Now updating " & DllName & ", please wait...")
            Thread.Sleep(1000)
            ' The old file is deleted before the download, so a failed download leaves no copy and
            ' the program exits.
            If System.IO.File.Exists(path & DllName) = True Then _
                System.IO.File.Delete(path & DllName)

            Dim client As New Net.WebClient
            client.Headers.Add("Cache-Control", "no-cache")
            Try
                client.DownloadFile(String.Format("http://{0}:{1}{2}{3}", m_web_host, m_web_port, m_relative_path, DllName), path & DllName)
            Catch ex As Exception
                MsgBox("Error while trying to download support files, try again later.", MsgBoxStyle.Critical, DllName & " Liveupdate error")
                Application.Exit()
                End
            End Try
            client.Dispose()
            infoBox.Dispose()
        End If
    End Function

    ''' <summary>
    ''' Builds a small modal logon form in code and returns how it was closed. Account and Password
    ''' are overwritten with the box contents on both OK and Cancel. Through AcceptButton and
    ''' CancelButton, Enter acts as OK and Esc as Cancel.
    ''' </summary>
    Private Function PasswordBox(ByVal Caption As String, ByRef Account As String, ByRef Password As String) As System.Windows.Forms.DialogResult
        Dim dlg As New Form
        Dim lblAccount, lblPassword As New Label
        Dim txtAccount, txtPassword As New TextBox
        Dim ok As New Button
        Dim cancel As New Button
        Dim retval As DialogResult

        lblAccount.Text = "Account"
        lblAccount.Size = New Size(60, 20)
        lblAccount.Location = New Point(10, 10)
        lblPassword.Text = "Password"
        lblPassword.Size = New Size(60, 20)
        ' Each row sits 10 pixels below the one above. Labels are at x 10, text boxes start at x
        ' 70 after the 60-pixel labels, and buttons sit at x 230 past the 150-pixel boxes.
        lblPassword.Location = New Point(lblAccount.Left, lblAccount.Height + lblAccount.Top + 10)

        txtAccount.Size = New Size(150, 20)
        txtAccount.Location = New Point(lblAccount.Left + lblAccount.Width, 10)
        txtPassword.Size = New Size(150, 20)
        txtPassword.Location = New Point(txtAccount.Left, txtAccount.Height + txtAccount.Top + 10)
        txtPassword.PasswordChar = "*"

        ok.Text = "OK"
        ok.Location = New Point(txtAccount.Left + txtAccount.Width + 10, 10)
        ok.DialogResult = System.Windows.Forms.DialogResult.OK

        cancel.Text = "Cancel"
        cancel.Location = New Point(ok.Left, ok.Height + ok.Top + 10)
        cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel

        dlg.Size = New Size(320, 100)
        dlg.Text = Caption
        dlg.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        dlg.MaximizeBox = False
        dlg.MinimizeBox = False
        dlg.ControlBox = False
        dlg.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        dlg.AcceptButton = ok
        dlg.CancelButton = cancel

        dlg.Controls.Add(lblAccount)
        dlg.Controls.Add(lblPassword)
        dlg.Controls.Add(txtAccount)
        dlg.Controls.Add(txtPassword)
        dlg.Controls.Add(ok)
        dlg.Controls.Add(cancel)

        retval = dlg.ShowDialog
        Account = txtAccount.Text
        Password = txtPassword.Text
        dlg.Dispose()

        Return retval
    End Function

    ''' <summary>
    ''' Inflates a whole byte array through decompression_engine and decodes the result as ASCII,
    ''' where any byte above 127 becomes "?".
    ''' </summary>
    Public Function Uncompress_String(ByVal theBytes() As Byte) As String
        Dim worker As Byte()
        Dim decomp = New decompression.decompression_engine(theBytes)

        Dim a As System.Text.ASCIIEncoding

        worker = decomp.readtoend()
        a = New System.Text.ASCIIEncoding

        Return a.GetString(worker)
    End Function

    ''' <summary>
    ''' Modeless status window used during updates. It shows itself when constructed and stays open
    ''' until the caller disposes it.
    ''' </summary>
    Public Class DisplayBox
        Inherits System.Windows.Forms.Form
        Private lbl As New Label

        Public WriteOnly Property Message() As String
            Set(ByVal Value As String)
                lbl.Text = Value
                ' Refresh repaints at once. This is needed because the UI thread is busy with
                ' Sleep or a download and would not process paint messages otherwise.
                lbl.Refresh()
            End Set
        End Property

        Public Sub New(ByVal Caption As String, ByVal Message As String)
            Size = New Size(320, 100)
            Text = Caption
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ControlBox = False
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen

            lbl.Location = New Point(0, 0)
            lbl.Size = New Size(315, 75)
            lbl.TextAlign = ContentAlignment.MiddleCenter
            lbl.Text = Message
            Me.Controls.Add(lbl)

            ' Show followed by Refresh makes the window paint immediately, even though the caller
            ' then blocks.
            Me.Show()
            Me.Refresh()
        End Sub

    End Class

End Class
