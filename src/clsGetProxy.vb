Imports System.Runtime.InteropServices
Imports System.Net
Imports Microsoft.Win32


''' <summary>
''' Finds the proxy for a URL from the current user's Internet Settings, trying auto-detect, the
''' configuration script and the plain proxy in that order.
''' </summary>
Public Class clsGetProxy


    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure WINHTTP_AUTOPROXY_OPTIONS
        <MarshalAs(UnmanagedType.U4)> _
        Public dwFlags As Integer
        <MarshalAs(UnmanagedType.U4)> _
        Public dwAutoDetectFlags As Integer
        Public lpszAutoConfigUrl As String
        Private lpvReserved As IntPtr
        <MarshalAs(UnmanagedType.U4)> _
        Private dwReserved As Integer
        Public fAutoLoginIfChallenged As Boolean
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Private Structure WINHTTP_PROXY_INFO
        <MarshalAs(UnmanagedType.U4)> _
        Private dwAccessType As Integer
        Public lpszProxy As String
        Private lpszProxyBypass As String
    End Structure

    <DllImport("winhttp.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function WinHttpGetProxyForUrl(ByVal http As IntPtr, _
        ByVal url As String, ByRef options As WINHTTP_AUTOPROXY_OPTIONS, _
        ByRef info As WINHTTP_PROXY_INFO) As Boolean
    End Function    'WinHttpGetProxyForUrl

    <DllImport("winhttp.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function WinHttpOpen(ByVal lpszAgent As String, _
        ByVal dwAccessType As Integer, ByVal lpszProxy As IntPtr, _
        ByVal lpszProxyBypass As IntPtr, ByVal dwFlags As Integer) As IntPtr
    End Function    'WinHttpOpen

    <DllImport("winhttp.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Private Shared Function WinHttpCloseHandle(ByVal hInternet As IntPtr) As Boolean
    End Function    'WinHttpCloseHandle

    ''' <summary>
    ''' Filled by GetDynamicProxy. Proxy joins each result found with ";", and LastError keeps only
    ''' the latest error.
    ''' </summary>
    Public Proxy As String = ""
    Public LastError As String = ""
    Public DoAutoDetect As Boolean = False
    Public DoConfigScript As Boolean = False
    Public DoUseProxy As Boolean = False
    Public ResultAutoDetect As String = ""
    Public ResultConfigurationScript As String = ""
    Public ResultUseProxy As String = ""

    ''' <summary>
    ''' Every result field is cleared first, so nothing carries over from an earlier call. Returns
    ''' "" when no proxy was found.
    ''' </summary>
    Public Function GetDynamicProxy(ByVal url As String, Optional ByVal SetGlobalProxy As Boolean = False) As String
        Proxy = ""
        LastError = ""
        DoAutoDetect = False
        DoConfigScript = False
        DoUseProxy = False
        ResultAutoDetect = ""
        ResultConfigurationScript = ""
        ResultUseProxy = ""
        'Registry key contains a BLOB that determines which settings
        '  are assigned

        Dim RegCU As RegistryKey
        Dim buf() As Byte

        Try
            'Open the current user registry on this computer
            RegCU = Registry.CurrentUser
            RegCU = RegCU.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Internet Settings\Connections")
            'Extract default connections settings
            '  note this is an array of bytes
            buf = RegCU.GetValue("DefaultConnectionSettings")
            RegCU.Close()
            ' The flags byte is at index 8, so a shorter blob leaves every option off.
            If buf.Length < 9 Then
                LastError = "Registry entry DefaultConnectionSettings returned less than 9 bytes"
            Else
                ' Bit 2 turns on the plain proxy, bit 4 the configuration script and bit 8
                ' auto-detect. Any number of them may be set.
                If buf(8) And 2 Then
                    DoUseProxy = True
                End If
                If buf(8) And 4 Then
                    DoConfigScript = True
                End If
                If buf(8) And 8 Then
                    DoAutoDetect = True
                End If
            End If
        Catch ex As Exception
            LastError = "Error while retrieving registry entry DefaultConnectionSettings: " & ex.Message
            ' Any failure reading the blob falls back to the plain default proxy.
            DoUseProxy = True
        End Try

        Dim ProxyInfo As String

        ' Errors in each step are caught and recorded, so the later steps still run.
        If DoAutoDetect = True Then
            Dim autoProxyOptions As New WINHTTP_AUTOPROXY_OPTIONS

            'AutoDetect is called first, and then ConfigurationScript
            '  if both values are returned by the registry key.

            'init the options structure
            'set values for automatic detection
            'set values for location detection
            autoProxyOptions.dwFlags = 1
            autoProxyOptions.dwAutoDetectFlags = 3
            autoProxyOptions.fAutoLoginIfChallenged = True
            'get the proxy
            Try
                ProxyInfo = DoGetDefaultProxy(url, autoProxyOptions)
                Proxy &= IIf(Proxy.Length > 0, ";", "") & ProxyInfo
                ResultAutoDetect = ProxyInfo
            Catch ex As Exception
                LastError = "Error while retrieving Automatically Detect settings: " & ex.Message
            End Try
        End If

        If DoConfigScript = True Then
            Dim ProxyOptions As New WINHTTP_AUTOPROXY_OPTIONS
            'get config URL from registry, set structure for configURL
            Dim url_config As String
            'init the options structure
            RegCU = Registry.CurrentUser
            RegCU = RegCU.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Internet Settings")
            ' The script address comes from AutoConfigURL, not from the connection blob.
            url_config = CStr(RegCU.GetValue("AutoConfigURL"))
            RegCU.Close()
            ProxyOptions.dwFlags = 2
            ProxyOptions.dwAutoDetectFlags = 0
            ProxyOptions.lpszAutoConfigUrl = url_config
            Dim res As String
            Try
                res = DoGetDefaultProxy(url, ProxyOptions)
                If res.Length > 0 Then Proxy &= IIf(Proxy.Length > 0, ";", "") & res
                ResultConfigurationScript = res
            Catch ex As Exception
                LastError = "Error while retrieving User Configuration Script settings: " & ex.Message
            End Try
        End If

        If DoUseProxy = True Then
            Try
                ' Takes the address of the framework's default proxy. A failure here only sets
                ' LastError.
                Dim ProxyString As String = WebProxy.GetDefaultProxy().Address.ToString()
                Proxy &= IIf(Proxy.Length > 0, ";", "") & ProxyString
                ResultUseProxy = ProxyString
            Catch ex As Exception
                LastError = "Default Proxy error: " & ex.Message
            End Try
        End If

        ' The global proxy changes only when the caller asks and some proxy was found.
        If Proxy.Length > 0 Then
            If SetGlobalProxy Then SetGlobalProxySelection()
        End If
        Return Proxy

    End Function
    ''' <summary>
    ''' Opens a WinHTTP session just for this lookup and closes it afterwards. Returns "" when the
    ''' lookup fails or names no proxy.
    ''' </summary>
    Private Function DoGetDefaultProxy(ByVal url As String, ByRef autoProxyOptions As WINHTTP_AUTOPROXY_OPTIONS) As String

        Dim buf As String
        Dim session As IntPtr

        'the Session must be open for at least the length
        'of time that the proxy lookup runs

        'key the application within the web proxy information
        Dim proxyInfo As WINHTTP_PROXY_INFO = Nothing

        session = WinHttpOpen("Lordarel Client", 1, IntPtr.Zero, IntPtr.Zero, 0)
        proxyInfo = Nothing
        buf = ""
        If WinHttpGetProxyForUrl(session, url, autoProxyOptions, proxyInfo) Then
            If proxyInfo.lpszProxy Is Nothing = False Then
                buf = proxyInfo.lpszProxy
            End If
        End If
        WinHttpCloseHandle(session)
        Return buf

    End Function

    Public Function SetGlobalProxySelection()
        ' With no proxy found, the global selection is left unchanged.
        If Me.Proxy.Length = 0 Then Return Nothing

        Dim wProxy As New WebProxy()

        ' Get the existing proxy as a starting point
        Try
            ' Get the proxy, the resulting proxy has the current user's credentials set
            wProxy = WebProxy.GetDefaultProxy()
        Catch ex1 As Exception
        End Try

        ' Picks one of the found entries, so with several entries the chosen proxy can differ
        ' between calls.
        Dim sRandomProxy = GetRandomProxy()
        If sRandomProxy.ToLower.StartsWith("http://") = False Then
            sRandomProxy = "http://" & sRandomProxy
        End If
        wProxy.Address = New Uri(sRandomProxy)
        ' The proxy is given the logged-on user's credentials.
        wProxy.Credentials = System.Net.CredentialCache.DefaultCredentials
        ' Affects every later web request in the process that uses the default proxy.
        GlobalProxySelection.Select = wProxy

    End Function

    ''' <summary>
    ''' Returns "" when there is no proxy and the entry itself when there is one. Otherwise it
    ''' returns a random entry from the ";"-separated list, empty entries left out.
    ''' </summary>
    Public Function GetRandomProxy() As String
        If Proxy.Length = 0 Then Return ""
        Dim sProxies() As String = Proxy.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        If sProxies.Length = 1 Then Return sProxies(0)

        Dim now As DateTime = DateTime.Now
        ' Seeded from the current millisecond, so only 1000 seeds are possible.
        Dim rnd As New Random(now.Millisecond)

        Return sProxies(rnd.Next(0, sProxies.Length))

    End Function
End Class
