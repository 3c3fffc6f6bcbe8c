' Starts the application server stand-in (stubs/AppServer) in the test process.
Public Class StandIn
    Implements IDisposable

    Public ReadOnly Server As AppServer.Server
    Public ReadOnly Port As Integer

    Public Sub New(Optional ByVal center As String = Nothing)
        Port = FreePort()
        Server = New AppServer.Server(Port, GetType(TicketSearch.Form1).Assembly.Location, center)
        Server.Start()
    End Sub

    ' A client of the program's own, logged in as the given user.
    Public Function Connect(Optional ByVal account As String = "admin", Optional ByVal password As String = "admin") As TicketSearch.Lanletra
        Return New TicketSearch.Lanletra("127.0.0.1", CShort(Port), account, password)
    End Function

    ' AppData loaded the way the program's start does it (FormInitThread), or Nothing on failure.
    Public Function Login(Optional ByVal account As String = "admin", Optional ByVal password As String = "admin") As TicketSearch.AppData
        Dim app As New TicketSearch.AppData()
        app.m_Lanletra = Connect(account, password)
        Dim init As New TicketSearch.FormInitThread()
        Dim done As New Threading.ManualResetEvent(False)
        Dim success As Boolean = False
        AddHandler init.Stopped, Sub(ok As Boolean)
                                     success = ok
                                     done.Set()
                                 End Sub
        init.Start(New TicketSearch.App_INIT_PARAMS With {.m_AppData = app})
        done.WaitOne(60000)
        Return If(success, app, Nothing)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
    End Sub

    ' The client keeps its port in a Short, so the port is taken below 32768.
    Public Shared Function FreePort() As Integer
        For candidate As Integer = 20000 + New Random().Next(5000) To 32767
            Try
                Dim probe As New Sockets.TcpListener(IPAddress.Loopback, candidate)
                probe.Start()
                probe.Stop()
                Return candidate
            Catch ex As Sockets.SocketException
            End Try
        Next
        Throw New InvalidOperationException("no free port")
    End Function

End Class
