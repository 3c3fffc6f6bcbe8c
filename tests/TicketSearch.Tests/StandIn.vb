' Starts the application server stand-in (stubs/AppServer) in the test process.
Public Class StandIn
    Implements IDisposable

    Public ReadOnly Server As AppServer.Server
    Public ReadOnly Port As Integer
    ' The long-term storage server, where asked for.
    Public ReadOnly LongTerm As AppServer.Server
    Public ReadOnly LongTermPort As Integer

    Public Sub New(Optional ByVal center As String = Nothing, Optional ByVal withLongTerm As Boolean = False)
        Dim exe As String = GetType(TicketSearch.Form1).Assembly.Location
        If withLongTerm Then
            LongTermPort = FreePort()
            LongTerm = New AppServer.Server(LongTermPort, exe, center, 0, True)
            LongTerm.Start()
        End If
        Port = FreePort()
        Server = New AppServer.Server(Port, exe, center, LongTermPort)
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

    ' The main window with the logged-in data, as Form1 holds it after its start (not shown).
    Public Shared Function MainWindow(ByVal app As TicketSearch.AppData) As TicketSearch.Form1
        Dim main As New TicketSearch.Form1()
        Dim listHandle As IntPtr = Find(Of ListView)(main, "ListViewTickets").Handle
        main.m_AppData = app
        main.m_SearchCriteria = New TicketSearch.TicketSearchCriteria(app.GET_TICKET_COLUMNS())
        Return main
    End Function

    ' The ticket window that Form1's DETAILS opens for the ticket, loaded (shown) and ready.
    Public Shared Function OpenTicket(ByVal main As TicketSearch.Form1, ByVal ticket As String, ByVal revision As String) As TicketSearch.FormTicketDisplay
        Return OpenTicket(main, main.m_AppData.m_Lanletra.GetSqlDs(String.Format(
            "SELECT [id], [ticket], [revision], [original_ticket] FROM [Tickets] WHERE [ticket] = '{0}' AND [revision] = '{1}'", ticket, revision)).Tables(0).Rows(0))
    End Function

    ' The same for a row of the main window's list.
    Public Shared Function OpenTicket(ByVal main As TicketSearch.Form1, ByVal row As DataRow) As TicketSearch.FormTicketDisplay
        Dim load As Reflection.MethodInfo = GetType(TicketSearch.Form1).GetMethod("LOAD_TICKET_DATA", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim display As New TicketSearch.FormTicketDisplay()
        display.m_AppData = main.m_AppData
        display.m_TicketData = CType(load.Invoke(main, New Object() {row}), TicketSearch.CTicketData)
        If main.m_AppData.DataSource = TicketSearch.AppData.SearchDataSource.LongTermServer Then display.m_szLTSDB = String.Format("[{0}]..", main.m_SearchCriteria.m_szDatabase)
        display.Show()
        Return display
    End Function

    ' Runs action, which opens modal dialogs, while a timer plays the user: every message box is
    ' read and closed, and each open dialog of a type in handlers is handed to its handler, tick
    ' after tick, whenever the handler's last call has returned. Gives the message box texts.
    Public Shared Function Drive(ByVal action As Action, ByVal handlers As Dictionary(Of Type, Action(Of Form))) As List(Of String)
        Dim messages As New List(Of String)
        Dim busy As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If busy.Contains(f) OrElse Not f.Visible Then Continue For
                    If f.GetType().Name = "MessageBoxForm" Then
                        busy.Add(f)
                        messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                        ' Its default button: OK or Yes.
                        CType(f.AcceptButton, Button).PerformClick()
                    ElseIf handlers.ContainsKey(f.GetType()) Then
                        ' Outside the tick, so that the timer goes on while the handler waits.
                        busy.Add(f)
                        Dim target As Form = f
                        f.BeginInvoke(Sub()
                                          handlers(target.GetType())(target)
                                          busy.Remove(target)
                                      End Sub)
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
        End Try
        Return messages
    End Function

    ' Handles the common dialogs: the save dialog saves as savePath, the others are accepted.
    Public Shared Sub AddCommonDialogs(ByVal handlers As Dictionary(Of Type, Action(Of Form)), Optional ByVal savePath As String = Nothing)
        handlers(GetType(CommonDialog).GetNestedType("DialogForm", Reflection.BindingFlags.NonPublic)) =
            Sub(f As Form)
                Dim save As Button = AllControls(f).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Save")
                If save Is Nothing Then
                    CType(f.AcceptButton, Button).PerformClick()
                Else
                    f.Controls.OfType(Of ComboBox).Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox)).Text = savePath
                    save.PerformClick()
                End If
            End Sub
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ' Calls a private method of the program's, as the control that it handles would.
    Public Shared Sub Click(ByVal target As Object, ByVal handler As String)
        Dim method As Reflection.MethodInfo = target.GetType().GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        method.Invoke(target, If(method.GetParameters().Length = 0, Nothing, New Object() {Nothing, Nothing}))
    End Sub

    ' A control of a form by its name.
    Public Shared Function Find(Of T As Control)(ByVal form As Control, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ' The program started as a user starts it (mono TicketSearch.exe [argument]), with its column
    ' layout in dataHome. monoOptions go before the exe; each line of its output, where asked
    ' for, is handed to output as it is written.
    Public Shared Function Program(ByVal argument As String, ByVal dataHome As String, Optional ByVal monoOptions As String = "",
                                   Optional ByVal output As DataReceivedEventHandler = Nothing) As Process
        Dim start As New ProcessStartInfo("stdbuf", String.Format("-oL mono {0} ""{1}"" {2}", monoOptions, New Uri(GetType(TicketSearch.Form1).Assembly.CodeBase).LocalPath,
                                                                If(argument Is Nothing, "", """" & argument & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = output IsNot Nothing}
        start.EnvironmentVariables("XDG_DATA_HOME") = dataHome
        Dim started As Process = Process.Start(start)
        If output IsNot Nothing Then
            AddHandler started.OutputDataReceived, output
            started.BeginOutputReadLine()
        End If
        Return started
    End Function

    ' The X window of another process whose title matches the pattern, once it is shown (xdotool,
    ' which ends with no answer where a window goes away while it looks; it then looks again).
    Public Shared Function Window(ByVal titlePattern As String) As String
        For attempt As Integer = 1 To 12
            Using search As Process = Process.Start(New ProcessStartInfo("timeout", "5 xdotool search --sync --onlyvisible --name """ & titlePattern & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Dim found As String = search.StandardOutput.ReadLine()
                If found IsNot Nothing Then Return found
            End Using
        Next
        Return Nothing
    End Function

    ' Presses a key (xdotool's name for it) in a window of another process.
    Public Shared Sub Key(ByVal window As String, ByVal name As String)
        Process.Start(New ProcessStartInfo("xdotool", String.Format("key --window {0} {1}", window, name)) With {.UseShellExecute = False}).WaitForExit()
    End Sub

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Size:=192)>
    Private Structure XClientMessageEvent
        Public type As Integer
        Public serial As IntPtr
        Public send_event As Integer
        Public display As IntPtr
        Public window As IntPtr
        Public message_type As IntPtr
        Public format As Integer
        Public data0 As IntPtr
    End Structure

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XInternAtom Lib "libX11.so.6" (ByVal display As IntPtr, ByVal name As String, ByVal onlyIfExists As Boolean) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal propagate As Boolean, ByVal mask As IntPtr, ByRef message As XClientMessageEvent) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal display As IntPtr) As Integer

    ' Closes a window of another process as a window manager's close box does: it sends the
    ' window the X protocol's WM_DELETE_WINDOW message.
    Public Shared Sub CloseWindow(ByVal window As String)
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim message As New XClientMessageEvent With {.type = 33, .window = New IntPtr(Long.Parse(window)), .format = 32,
                                                     .message_type = XInternAtom(display, "WM_PROTOCOLS", False),
                                                     .data0 = XInternAtom(display, "WM_DELETE_WINDOW", False)}
        XSendEvent(display, message.window, False, IntPtr.Zero, message)
        XCloseDisplay(display)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
        If LongTerm IsNot Nothing Then LongTerm.Stop()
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
