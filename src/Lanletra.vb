Option Strict Off
Option Explicit On 

Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Net

''' <summary>
''' Client side of the Lanletra request protocol. Most request methods build a semicolon-separated
''' command, send it by POST to /LanletraRequest on web_host:web_port, and turn the text reply into
''' a Boolean or string result, with the reason in szError.
''' </summary>
Public Class Lanletra
    Inherits LanletraCommands

    ''' <summary>
    ''' Stores the server address and credentials that every request embeds. login_time is set here
    ''' and is the clock that QuickMrSidZoom compares against max_login_hours.
    ''' </summary>
    Public Sub New(ByVal szWebHost As String, ByVal nWebPort As Short, ByVal szAccount As String, ByVal szPassword As String)
        web_host = szWebHost
        web_port = nWebPort
        account = szAccount
        password = szPassword
        login_time = Now
    End Sub

    ''' <summary>
    ''' Leaves every field at its default, so the connection fields must be assigned before any
    ''' request method builds its URL from them.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reachability probe that needs no instance state. It does a GET on /parsley and treats any
    ''' exception from WebClient (name resolution, refused connection, HTTP error status) as
    ''' failure, with the exception message in szError.
    ''' </summary>
    Public Shared Function ParsleyEx(ByVal szHost As String, ByVal nPort As Integer, ByRef szError As String) As Boolean
        Try
            Using client As New WebClient()
                Dim request As String = _
                    String.Format("http://{0}:{1}/parsley", szHost, nPort)

                Using stream As Stream = client.OpenRead(request)
                    Using reader As New StreamReader(stream)
                        ' The body is read to the end so that the whole response is transferred,
                        ' but its content is discarded; only the absence of an exception counts as
                        ' success.
                        reader.ReadToEnd()
                    End Using
                End Using
            End Using

            Return True     ' ok, server is reacheable and running

        Catch ex As Exception

            szError = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Asks the server for the version of szAppName with the GetVer command. The call returns True
    ''' only when the reply looks like a four-part dotted version, and szVersion then holds that
    ''' reply.
    ''' </summary>
    Function GetProgramVersion(ByVal szAppName As String, ByRef szVersion As String, ByRef szError As String) As Boolean
        Dim client As WebClient
        Dim response() As Byte
        Dim responseS As String

        Try
            ' The Crypto.Password(6) value goes in two places: it is the first argument to
            ' Crypto.f and also the prefix of the body. The payload passed to Crypto.f is the UTC
            ' timestamp with " GMT", then account, password, command word and argument, joined by
            ' semicolons. The lock and SQL methods below build their bodies the same way.
            Dim szPassword As String = Crypto.Password(6)
            Dim szParms As String = _
                szPassword & _
                Crypto.f( _
                    szPassword, _
                    True, _
                    Date.Now.ToUniversalTime.ToString & " GMT;" & account & ";" & password & ";" & _
                    "GetVer;" & _
                    szAppName _
                    )

            client = New WebClient()
            client.Headers.Add("Cache-Control", "no-cache")
            ' The reply bytes are decoded as ASCII, so any byte above 127 becomes '?' in
            ' responseS.
            response = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", web_host, web_port), "POST", Encoding.ASCII.GetBytes(szParms))
            responseS = Encoding.ASCII.GetString(response)
            client.Dispose()
        Catch ex As Exception

            szError = ex.Message
            client.Dispose()

            Return False
        End Try

        ' make sure we got a response
        If responseS Is Nothing Then
            If response Is Nothing Then
                szError = "No Response String [NULL]"
            Else
                szError = String.Format("No Response String [{0}]", response.Length)
            End If

            Return False
        End If

        If responseS.Length > 0 Then
            szVersion = responseS

            ' A one-character reply cannot be a version, so it skips the check and is returned as
            ' the error text.
            If szVersion.Length > 1 Then    ' are we confused?
                ' check that it looks like a version number
                Dim len As Integer = szVersion.Length, num As Integer = 0, dot As Integer = 0, other As Integer = 0

                For ix As Integer = 0 To len - 1
                    ' Each character is counted as a digit, a dot or something else. The three
                    ' counts together decide whether the reply is accepted.
                    If Char.IsDigit(szVersion(ix)) Then num += 1 _
                    Else If CStr(szVersion(ix)) = "." Then dot += 1 Else other += 1
                Next

                If dot = 3 AndAlso num >= 4 AndAlso other = 0 Then Return True ' we have a reasonable version string
            End If
        End If

        ' any other condition is a failure
        szError = responseS
        ' Every rejected reply, including an empty one, is returned verbatim through szError.
        ' szVersion may already hold that rejected text.
        Return False
    End Function

    ''' <summary>
    ''' Makes DllName available in one of two ways, chosen by whether the process has a command-line
    ''' argument. With an argument, the assembly is loaded straight from the server folder of that
    ''' URL. Without one, the local copy beside the executable is replaced whenever it is missing or
    ''' its ProductVersion differs from the server's answer. Every path that returns gives True,
    ''' because a download failure ends the process instead.
    ''' </summary>
    Function GetDLLEx(ByVal DllName As String, ByVal szRelativePath As String) As Boolean ' Get a DLL file - uses .ini file replacement for priority
        Dim args As String() = Environment.GetCommandLineArgs
        If args.Length > 1 Then ' we started from the Lanletra ActiveX "minimal interface"
            Dim parms As String() = args(1).Split("?"c)
            Dim cmd As String = parms(0).Substring(0, parms(0).LastIndexOf("/") + 1)    ' get everything up to last FW slash

            Reflection.Assembly.LoadFrom(String.Format(cmd & "/" & DllName, web_host, web_port))    ' load directly from the server path
        Else ' started from the downloaded .ini file interface therefore we need to find and replace the file
            ' sPath keeps its trailing backslash, so sPath & DllName is a full file path.
            Dim sPath As String = args(0).Substring(0, args(0).LastIndexOf("\") + 1)    ' directory of the executable
            Dim ExeName As String = args(0).Substring(args(0).LastIndexOf("\") + 1)
            Dim RelPath As String = szRelativePath

            If Not RelPath.EndsWith("/") Then RelPath &= "/"    ' make sure the relative path ends with a slash

            Dim sInstallVer As String = ""
            Dim sAppVer As String = ""

            If File.Exists(sPath & DllName) Then
                sInstallVer = Diagnostics.FileVersionInfo.GetVersionInfo(sPath & DllName).ProductVersion
                sAppVer = GetCommand("getver;" & RelPath & DllName, True)
            End If
            If Not File.Exists(sPath & DllName) OrElse sInstallVer <> sAppVer Then
                ' The old copy is removed before downloading, so a failed download leaves no file
                ' behind.
                If File.Exists(sPath & DllName) Then File.Delete(sPath & DllName)
                Dim client As New WebClient()
                client.Headers.Add("Cache-Control", "no-cache")
                Try
                    client.DownloadFile(String.Format("http://{0}:{1}{2}{3}", web_host, web_port, RelPath, DllName), sPath & DllName)
                Catch ex As Exception
                    MsgBox("Error while trying to download support files, try again later.", MsgBoxStyle.Critical, DllName & " Liveupdate error")
                    ' After the message box, Application.Exit and End stop the process, so the
                    ' caller never sees a failure result.
                    Windows.Forms.Application.Exit()
                    End
                End Try
                client.Dispose()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Encodes the text as ASCII bytes and then as base64. Characters outside ASCII become '?'
    ''' first. For example, "AB" becomes the bytes 65 and 66, which encode to "QUI=".
    ''' </summary>
    Private Shared Function Base64String(ByVal szInputText As String) As String
        Dim enc As Encoding = Encoding.ASCII

        Dim binaryData() As Byte = enc.GetBytes(szInputText)

        '# re-encoded to base64
        Dim encoded As String = Convert.ToBase64String(binaryData)
        Return encoded
    End Function

    ''' <summary>
    ''' Sends DelLock for szLockName. Any reply starting with "OK" counts as success. An empty reply
    ''' is reported as "[Unspecified Error]", and any other reply is passed back verbatim in
    ''' szError.
    ''' </summary>
    Function Lock_Delete(ByVal szLockName As String, ByRef szError As String) As Boolean
        Dim client As WebClient
        Dim response() As Byte
        Dim responseS As String

        Try
            Dim szPassword As String = Crypto.Password(6)
            Dim szParms As String = _
                szPassword & _
                Crypto.f( _
                    szPassword, _
                    True, _
                    Date.Now.ToUniversalTime.ToString & " GMT;" & account & ";" & password & ";" & _
                    "DelLock;" & _
                    szLockName _
                    )

            client = New WebClient()
            client.Headers.Add("Cache-Control", "no-cache")
            response = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", web_host, web_port), "POST", Encoding.ASCII.GetBytes(szParms))
            responseS = Encoding.ASCII.GetString(response)
            client.Dispose()
        Catch ex As Exception

            szError = ex.Message
            client.Dispose()
            Return False
        End Try

        ' make sure we got a response
        If responseS Is Nothing Then
            If response Is Nothing Then
                szError = "No Response String [NULL]"
            Else
                szError = String.Format("No Response String [{0}]", response.Length)
            End If

            Return False
        End If

        If responseS.StartsWith("OK") Then
            Return True
        ElseIf responseS.Length = 0 Then
            szError = "[Unspecified Error]"
            Return False
        Else
            szError = responseS
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same request and reply handling as Lock_Delete, with the command word RefreshLock.
    ''' </summary>
    Function Lock_Refresh(ByVal szLockName As String, ByRef szError As String) As Boolean
        Dim client As WebClient
        Dim response() As Byte
        Dim responseS As String

        Try
            Dim szPassword As String = Crypto.Password(6)
            Dim szParms As String = _
                szPassword & _
                Crypto.f( _
                    szPassword, _
                    True, _
                    Date.Now.ToUniversalTime.ToString & " GMT;" & account & ";" & password & ";" & _
                    "RefreshLock;" & _
                    szLockName _
                    )

            client = New WebClient()
            client.Headers.Add("Cache-Control", "no-cache")
            response = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", web_host, web_port), "POST", Encoding.ASCII.GetBytes(szParms))
            responseS = Encoding.ASCII.GetString(response)
            client.Dispose()
        Catch ex As Exception

            szError = ex.Message
            client.Dispose()
            Return False
        End Try

        ' make sure we got a response
        If responseS Is Nothing Then
            If response Is Nothing Then
                szError = "No Response String [NULL]"
            Else
                szError = String.Format("No Response String [{0}]", response.Length)
            End If

            Return False
        End If

        If responseS.StartsWith("OK") Then
            Return True
        ElseIf responseS.Length = 0 Then
            szError = "[Unspecified Error]"
            Return False
        Else
            szError = responseS
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same request and reply handling as Lock_Delete, with the command word AddLock.
    ''' </summary>
    Function Lock_Add(ByVal szLockName As String, ByRef szError As String) As Boolean
        Dim client As WebClient
        Dim response() As Byte
        Dim responseS As String

        Try
            Dim szPassword As String = Crypto.Password(6)
            Dim szParms As String = _
                szPassword & _
                Crypto.f( _
                    szPassword, _
                    True, _
                    Date.Now.ToUniversalTime.ToString & " GMT;" & account & ";" & password & ";" & _
                    "AddLock;" & _
                    szLockName _
                    )

            client = New WebClient()
            client.Headers.Add("Cache-Control", "no-cache")
            response = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", web_host, web_port), "POST", Encoding.ASCII.GetBytes(szParms))
            responseS = Encoding.ASCII.GetString(response)
            client.Dispose()
        Catch ex As Exception

            szError = ex.Message
            client.Dispose()
            Return False
        End Try

        ' make sure we got a response
        If responseS Is Nothing Then
            If response Is Nothing Then
                szError = "No Response String [NULL]"
            Else
                szError = String.Format("No Response String [{0}]", response.Length)
            End If

            Return False
        End If

        If responseS.StartsWith("OK") Then
            Return True
        ElseIf responseS.Length = 0 Then
            szError = "[Unspecified Error]"
            Return False
        Else
            szError = responseS
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as an Integer. A missing DataSet, no tables or no
    ''' rows all give -1. A NULL in that cell makes CInt throw.
    ''' </summary>
    Function SQL_SELECT_COUNT(ByVal szSQL As String) As Integer
        Dim ds As DataSet = GetSqlDs(szSQL, False)
        If ds Is Nothing Then Return -1
        If ds.Tables.Count = 0 Then Return -1
        If ds.Tables(0).Rows.Count <= 0 Then Return -1
        Return CInt(ds.Tables(0).Rows(0).Item(0))
    End Function


    ''' <summary>
    ''' ServerAndPort "mail:110" is sent as "mail;110" inside the Delivery command. Unless the reply
    ''' starts with "ERR", the reply is trimmed to the text after the echoed cmd and before a
    ''' trailing CRLF "* ". For example, cmd "STAT" with reply "x STAT 5 1200" &amp; vbCrLf &amp; "*
    ''' " yields "5 1200".
    ''' </summary>
    Function GetDeliveryCommand(ByVal cmd As String, ByVal ServerAndPort As String) As String
        Dim result As String = GetCommand("Delivery;" & ServerAndPort.Replace(":", ";") & ";" & account & ";" & password & ";" & cmd, True)
        If Not result.StartsWith("ERR") Then
            ' The +1 skips the single character that follows the echoed command, normally a
            ' separator.
            If result.IndexOf(cmd) >= 0 Then result = result.Substring(result.IndexOf(cmd) + cmd.Length + 1)
            If result.EndsWith(Chr(13) & Chr(10) & "* ") Then result = result.Substring(0, result.LastIndexOf(Chr(13) & Chr(10) & "* "))
        End If
        Return result
    End Function

    ''' <summary>
    ''' Runs szSQL on the server with the sqlcmd command. Success needs a reply starting with "OK "
    ''' followed by the row count. On every failure nRowsAffected is 0; for an empty reply szError
    ''' receives Nothing, because s is never assigned.
    ''' </summary>
    Function ExecuteCommand(ByVal szSQL As String, ByRef nRowsAffected As Integer, ByRef szError As String) As Boolean
        Dim s As String
        Dim client As WebClient
        Dim response() As Byte
        Dim responseS As String

        Try
            Dim szPassword As String = Crypto.Password(6)
            Dim szParms As String = _
                szPassword & _
                Crypto.f( _
                    szPassword, _
                    True, _
                    Date.Now.ToUniversalTime.ToString & " GMT;" & account & ";" & password & ";" & _
                    "sqlcmd;" & _
                    szSQL _
                )

            client = New WebClient()
            client.Headers.Add("Cache-Control", "no-cache")
            response = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", web_host, web_port), "POST", Encoding.ASCII.GetBytes(szParms))
            responseS = Encoding.ASCII.GetString(response)
            client.Dispose()
        Catch ex As Exception

            szError = ex.Message
            client.Dispose()
            Return False
        End Try

        ' make sure we got a response
        If responseS Is Nothing Then
            szError = "No Response From Server"
            nRowsAffected = 0
            Return False
        End If

        If responseS.Length > 0 Then
            s = responseS

            If responseS.StartsWith("OK ") Then
                ' Val reads the leading number, so "OK 12 rows" gives 12 rows affected.
                nRowsAffected = CInt(Val(responseS.Substring(3)))
                Return True
            End If
        End If
        szError = s
        nRowsAffected = 0
        Return False
    End Function

    ''' <summary>
    ''' Requests a zoomed map image for the point, downloads it into OrthoImage and fills mapcoords
    ''' with its bounds and per-pixel scale. It returns "OK" or error text. A reply starting with
    ''' "ERR" is thrown as an exception instead, so callers must handle both. The wait cursor is
    ''' restored on every exit.
    ''' </summary>
    Function QuickMrSidZoom(ByVal state As String, ByVal county As String, ByVal lat As Double, ByVal lon As Double, ByVal altitude As String, ByRef map As PictureBox, ByRef mapcoords As PolyMap.MapCoordinates, ByRef OrthoImage As Image) As String
        ' Once max_login_hours have passed since login_time, End terminates the process right
        ' after the message.
        If DateDiff(DateInterval.Hour, login_time, Now()) >= max_login_hours Then ' credentials have expired
            MsgBox("Login credentials have expired, please log in again!", MsgBoxStyle.Critical)
            End
        End If

        Dim SaveCursor As Cursor
        SaveCursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        Dim Response As String = ""
        Dim szPassword As String = Crypto.Password(6)
        Dim szParms As String = _
            szPassword & _
            Crypto.f( _
                szPassword, _
                True, _
                Date.Now.ToUniversalTime.ToString & " GMT;" & account & ";" & password & _
                ";QMcmd;" & _
                "zoom;" & (map.Width + 3) & ";" & (map.Height + 4) & ";" & state & ";" & county & ";" & lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ";" & lon.ToString(System.Globalization.CultureInfo.InvariantCulture) & ";" & altitude & ";mrsid" _
            )

        Dim client As WebClient
        Dim responseData() As Byte
        client = New WebClient()
        client.Headers.Add("Cache-Control", "no-cache")
        client.Headers.Add("Accept-Encoding", "deflate")
        If proxy = True Then client.Headers.Add("Proxy", "Gemini")
        Try
            responseData = client.UploadData(String.Format("http://{0}:{1}/LanletraRequest", web_host, web_port), "POST", Encoding.ASCII.GetBytes(szParms))
        Catch ex As Exception
            Response = "ERR - " & ex.Message
            ' A transport failure returns "ERR - ..." as the result without throwing, unlike a
            ' server "ERR" reply, which throws below.
            GoTo OutOfLoop
        End Try

        ' decompress
        Dim deflated As Boolean = False
        Dim i As Integer
        Dim h As System.Net.WebHeaderCollection = client.ResponseHeaders
        ' Header names and values are compared in lower case, so "Content-Encoding: Deflate" also
        ' routes the body through decompression.decompression_stream.
        For i = 0 To h.Count - 1
            If h.GetKey(i).ToLower() = "content-encoding" AndAlso _
                h.Get(i).ToLower() = "deflate" Then
                deflated = True
                Exit For
            End If
        Next

        If deflated Then
            Dim ms As New MemoryStream(responseData)
            Dim decStream As New decompression.decompression_stream(ms)
            Dim rdr As New StreamReader(decStream)
            Response = rdr.ReadToEnd()
            rdr.Close()
            decStream.Close()
            ms.Close()
        Else
            Response = System.Text.Encoding.ASCII.GetString(responseData)
        End If

        ' The client is disposed and the cursor restored before throwing, because the throw skips
        ' the shared exit at OutOfLoop.
        If Response.StartsWith("ERR") Then
            client.Dispose()
            Cursor.Current = SaveCursor
            Throw New Exception(Response)
        End If

        ' A blank reply skips all parsing and still returns "OK", leaving OrthoImage and mapcoords
        ' unchanged.
        If Response.Trim.Length > 0 Then
            Dim parts() As String = Response.Split(";"c)
            ' The expected reply is "OK;<image path>;top,bottom,left,right". Any other first field
            ' becomes the return value.
            If parts(0) <> "OK" Then
                Response = parts(0)
                GoTo OutOfLoop
            End If

            Try

                ' Clearing the headers drops Accept-Encoding, so the image is requested without
                ' deflate; only Cache-Control is added back.
                client.Headers.Clear()
                client.Headers.Add("Cache-Control", "no-cache")
                ' parts(1) is a server-relative path appended to host:port. The MemoryStream is
                ' left open, which GDI+ requires for as long as the Image exists.
                OrthoImage = System.Drawing.Image.FromStream(New MemoryStream(client.DownloadData(String.Format("http://{0}:{1}{2}", web_host, web_port, parts(1)))))
            Catch ex As Exception
                Response = "ERR - " & ex.Message
                GoTo OutOfLoop
            End Try

            ' For example, "45.2,45.1,-93.3,-93.1" gives Top 45.2, Bottom 45.1, Left -93.3 and
            ' Right -93.1.
            parts = parts(2).Split(","c)
            mapcoords.Top = Double.Parse(parts(0), System.Globalization.CultureInfo.InvariantCulture)
            mapcoords.Bottom = Double.Parse(parts(1), System.Globalization.CultureInfo.InvariantCulture)
            mapcoords.Left = Double.Parse(parts(2), System.Globalization.CultureInfo.InvariantCulture)
            mapcoords.Right = Double.Parse(parts(3), System.Globalization.CultureInfo.InvariantCulture)
            ' The scales divide mapcoords.Width and Height by the PictureBox size in pixels, not
            ' by the enlarged size that was requested.
            mapcoords.XtoLon = mapcoords.Width / map.Width
            mapcoords.YtoLat = mapcoords.Height / map.Height
        End If
        Response = "OK"
OutOfLoop:
        ' Shared exit for success and for non-throwing failures, releasing the client and
        ' restoring the saved cursor.
        client.Dispose()
        Cursor.Current = SaveCursor
        Return Response
    End Function


End Class
