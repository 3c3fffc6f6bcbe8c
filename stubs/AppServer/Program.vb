' Starts the application server stand-in (Server.vb):
'   AppServer.exe <port> <path of TicketSearch.exe> [center] [long-term port]
' Where the exe has no TicketSearch.ini beside it, one is written that points it at this server.
' With a long-term port, a second instance serves as the long-term storage server there.
'   AppServer.exe --link <port> <path of TicketSearch.exe> <account> <password>
' prints the link of the center's web login page that starts the program against the stand-in
' on that port with that account and password.
Module Program

    Sub Main(ByVal args() As String)
        If args.Length = 5 AndAlso args(0) = "--link" Then
            Console.WriteLine(New Server(Integer.Parse(args(1)), args(2), Nothing).Link(args(3), args(4), Now))
            Return
        End If
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: AppServer.exe <port> <path of TicketSearch.exe> [center] [long-term port]")
            Environment.Exit(2)
        End If
        Dim port As Integer = Integer.Parse(args(0))
        Dim ini As String = Path.ChangeExtension(args(1), ".ini")
        If Not File.Exists(ini) Then
            File.WriteAllText(ini, String.Format("web_host=http://127.0.0.1/ticketsearch{0}web_port={1}{0}", vbCrLf, port))
        End If
        Dim center As String = If(args.Length > 2 AndAlso args(2).Length > 0, args(2), Nothing)
        Dim longTermPort As Integer = If(args.Length > 3, Integer.Parse(args(3)), 0)
        Dim server As New Server(port, args(1), center, longTermPort)
        server.Start()
        Console.WriteLine("Application server stand-in on http://127.0.0.1:{0}/", port)
        If longTermPort > 0 Then
            Dim longTerm As New Server(longTermPort, args(1), center, 0, True)
            longTerm.Start()
            Console.WriteLine("Long-term storage server stand-in on http://127.0.0.1:{0}/", longTermPort)
        End If
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
