Option Explicit On
Option Strict Off

Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Web
Imports System.Web.Services
Imports System.Web.Mail
Imports System.Windows
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Net


''' <summary>
''' Startup and crash handling for the application. Main runs the UI on a dedicated STA foreground
''' thread and routes every unhandled exception to one report dialog. Restart starts a fresh UI
''' thread and then aborts the old one; Quit ends the process.
''' </summary>
Module Main

    ''' <summary>
    ''' Holds the current UI thread so that a restart can abort the previous thread after its
    ''' replacement is running.
    ''' </summary>
    Private StartFormThread As System.Threading.Thread
    ''' <summary>
    ''' Shown in error reports. It stays "&lt;unknown&gt;" unless GetHostAndPort decodes an account
    ''' from the command line.
    ''' </summary>
    Private Account As String = "<unknown>"  ' Lanletra login id

    Public Sub Main()
        h()
    End Sub

    ' Our functions are unprotected so here is our exception handling code to catch the errors
    <STAThread()> _
    Public Sub h()
        ' The thread is not a background thread, so the process keeps running after Main returns.
        ' STA is needed for Windows Forms dialogs and the clipboard.
        StartFormThread = New Threading.Thread(AddressOf Start)    ' run in its own thread
        StartFormThread.ApartmentState = Threading.ApartmentState.STA
        StartFormThread.Name = "StartFormThread"
        StartFormThread.IsBackground = False
        StartFormThread.Start()

    End Sub

    Public Sub Start()
        Dim currentDomain As AppDomain = AppDomain.CurrentDomain
        ' AppDomain events outlive the thread, so removing before adding keeps a single
        ' subscription each time a restart runs Start again.
        RemoveHandler currentDomain.UnhandledException, AddressOf OnUnhandledException
        AddHandler currentDomain.UnhandledException, AddressOf OnUnhandledException

        AddHandler Application.ThreadException, AddressOf OnGuiUnhandledException
        Try
            ' Application.Run blocks until Form1 closes; an exception that escapes it gets the
            ' same report as unhandled ones.
            Application.Run(New Form1)
        Catch ex As Exception
            HandleUnhandledException(ex)
        End Try
    End Sub

    Public Sub OnGuiUnhandledException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        HandleUnhandledException(e.Exception)
    End Sub

    Public Sub OnUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        HandleUnhandledException(e.ExceptionObject)
    End Sub

    ''' <summary>
    ''' sender is the exception itself, not the event source.
    ''' </summary>
    Public Sub HandleUnhandledException(ByVal sender As Object)
        ' No report is shown for a ThreadAbortException, because the restart branch below aborts
        ' the previous UI thread.
        If sender.GetType Is GetType(Threading.ThreadAbortException) Then
            Exit Sub            ' ignore these since they happen when the app exits anyway
        End If

        Dim response As DialogResult
        Dim frm As New frmError()
        frm.Text = Application.ProductName

        ' Each helper catches its own failures and returns placeholder text, so the report can
        ' still be built.
        Dim szClientIp As String = GetLocalIp()
        Dim szOS, szProxy As String
        Dim szServer As String = GetHostAndPort()
        frm.WebHostAndPort = szServer
        szOS = GetOS()
        szProxy = GetProxyServerName()

        frm.lblText.Text = "This application has taken an error from which it cannot recover.  You can report this error automatically by clicking on the 'Send Error Report' button.  If you are unable to use this then follow the manual procedure below." & vbCrLf & vbCrLf & _
                           "Manual reporting procedure: Please click on the 'Copy to clipboard' button and paste it with your user account name, the server you were connected to and a brief description of what you were doing at the time into an email and send it to: support@helpdesk.example" & vbCrLf & vbCrLf & _
                           "You may then click on 'Restart' to restart the application or click on 'Quit' to exit the application."

        ' The "zz" format adds the signed UTC offset in hours, such as "-05". This line requires
        ' the executing assembly to carry an AssemblyDescriptionAttribute, because element (0) is
        ' read without a check.
        frm.txtError.Text = _
            "Timestamp: " & Format(Now, "MM/dd/yy hh:mm:ss tt zz") & _
            vbCrLf & "OS Version: " & szOS & _
            vbCrLf & "Program: " & Application.ExecutablePath & _
            vbCrLf & "Application: " & Application.ProductName & " " & Application.ProductVersion & _
             " (" & Reflection.Assembly.GetExecutingAssembly.GetCustomAttributes(GetType(System.Reflection.AssemblyDescriptionAttribute), False)(0).Description.ToString & ")" & _
            vbCrLf & "Server: " & szServer & _
            vbCrLf & "Proxy: " & szProxy & _
            vbCrLf & "Account: " & Account & _
            vbCrLf & "Client: " & Dns.GetHostName & ", " & szClientIp & vbCrLf & vbCrLf & sender.ToString & vbCrLf & "<eom>"

        ' Places the caret at the start with nothing selected, so the report opens at its top.
        frm.txtError.SelectionStart = 0
        frm.txtError.SelectionLength = 0
        frm.message = frm.txtError.Text
        Beep()

        response = frm.ShowDialog()
        frm.Dispose()
        If response = DialogResult.Cancel Then
            ' Environment.Exit ends the process at once with exit code 1.
            Environment.Exit(1)
            'exits without running catches/finalies

        Else
            ' The reference is taken before h replaces StartFormThread. Any exception raised by
            ' Abort is ignored.
            Dim oldThread As Threading.Thread = StartFormThread
            h()
            Try
                oldThread.Abort()
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Function GetLocalIp() As String
        Try
            Dim adrList() As IPAddress = Dns.Resolve(Dns.GetHostName).AddressList

            Dim IpAddresses As String = ""

            For Each adr As IPAddress In adrList
                IpAddresses &= ", " & adr.ToString
            Next

            If IpAddresses.Length > 0 Then
                Return IpAddresses.Substring(2)
            Else
                Return "<no ip addresses found>"
            End If

        Catch ex As Exception
            Return "ERR - Unable to get ip addresses!"
        End Try
    End Function

    ''' <summary>
    ''' With a command-line argument, the text after '?' and before '#' goes through
    ''' Crypto.HexToAsc. Its first six characters and the remainder are passed to Crypto.f, whose
    ''' output is split on commas into host, port and account. Otherwise web_host and web_port are
    ''' read from the .ini file named after the executable. Any failure yields an error string
    ''' instead of throwing.
    ''' </summary>
    Private Function GetHostAndPort() As String
        Dim host, port As String
        Try
            host = ""
            port = ""

            Dim args() As String

            If Environment.GetCommandLineArgs.Length > 1 Then
                args = Environment.GetCommandLineArgs()
                args = Split(args(1), "?")
                args = Split(args(1), "#")
                Dim hex As String = Crypto.HexToAsc(args(0))
                Dim key As String = hex.Substring(0, 6), pwd As String = hex.Substring(6)
                Dim str As String = Crypto.f(key, False, pwd)
                args = str.Split(","c)
                host = args(0)
                port = args(1)
                Account = args(2)  ' save the account now
            Else    ' started without command line (parameter)
                Dim iniFile As String = Path.ChangeExtension(Windows.Forms.Application.ExecutablePath, ".ini")
                Dim sr As New StreamReader(iniFile, True)
                While sr.Peek >= 0
                    ' Lines are lowercased before the split, so keys match in any case but the
                    ' host also ends up lowercase. A later duplicate key overrides an earlier one.
                    Dim L As String = sr.ReadLine.ToLower
                    args = L.Split("="c)
                    If args(0).ToLower = "web_host" Then host = args(1)
                    If args(0).ToLower = "web_port" Then port = args(1)
                End While
                sr.Close()
                Dim slash As Integer = host.IndexOf("/", 7)
                If slash < 0 Then slash = host.Length
                host = host.Substring(0, slash).Substring(7)  'remove protocol from host for logging
            End If

            Return host & ":" & port
        Catch ex As Exception
            Return "ERR - Unable to get web host and port!"
        End Try

    End Function

    'Get the operating system of the user
    Public Function GetOS() As String
        Try
            ' Obtain and display information about current operating system.
            Return Environment.OSVersion.ToString
        Catch ex As Exception
            Return "<unknown>"
        End Try
    End Function

    'Get the proxy server of the user
    Public Function GetProxyServerName() As String
        Dim myProxy As New WebProxy
        Try
            Return WebProxy.GetDefaultProxy.Address.Host & ":" & CStr(WebProxy.GetDefaultProxy.Address.Port)

        Catch ex As Exception
            Return "<none or dynamic>"
        End Try
    End Function

End Module
