' Starts the application server stand-in (Server.vb):
'   AppServer.exe <port> <path of TicketSearch.exe> [center]
' Where the exe has no TicketSearch.ini beside it, one is written that points it at this server.
Module Program

    Sub Main(ByVal args() As String)
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: AppServer.exe <port> <path of TicketSearch.exe> [center]")
            Environment.Exit(2)
        End If
        Dim port As Integer = Integer.Parse(args(0))
        Dim ini As String = Path.ChangeExtension(args(1), ".ini")
        If Not File.Exists(ini) Then
            File.WriteAllText(ini, String.Format("web_host=http://127.0.0.1/ticketsearch{0}web_port={1}{0}", vbCrLf, port))
        End If
        Dim server As New Server(port, args(1), If(args.Length > 2, args(2), Nothing))
        server.Start()
        Console.WriteLine("Application server stand-in on http://127.0.0.1:{0}/", port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
