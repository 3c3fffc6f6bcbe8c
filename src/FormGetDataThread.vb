' Runs a list of query strings on a dedicated thread and collects one DataSet per entry into the
' shared parameter object. Start stores the parameter object and launches Run. Run raises Started,
' calls PerformFunction, turns an escaping exception into a detailed error text on the AppData,
' and then raises Stopped with the outcome. Every event is raised from the worker thread, so
' handlers have to marshal to their own UI thread.
Option Strict On
Option Explicit On 
Imports System.Threading
Public Class FormGetDataThread
    Public Event StatusUpdate(ByVal szStatus As String) ' Declare the event.
    Public Event Started()
    Public Event Stopped(ByVal bSuccess As Boolean) ' Declare the event.
    Private m_Thread As Thread
    Private m_PARAM As FormGetDataThreadParam = Nothing
    ''' <summary>
    ''' Each call creates a new thread that shares the parameter object with the caller without
    ''' locking, so its results are complete only once Stopped has been raised.
    ''' </summary>
    Public Sub Start(ByVal theParam As FormGetDataThreadParam)
        m_PARAM = theParam
        Dim start As New ThreadStart(AddressOf Run)
        m_Thread = New Thread(start)
        m_Thread.Name = "FormGetDataThread"
        m_Thread.Start()
    End Sub
    Public Sub Run()
        RaiseEvent Started()
        Try
            m_PARAM.m_bSuccess = PerformFunction()
        Catch ex As Exception
            ' Message, source and stack trace are separated by blank lines, and this text replaces
            ' any per-command error that PerformFunction wrote earlier.
            m_PARAM.m_AppData.m_szLastError = (ex.Message + ControlChars.CrLf + ControlChars.CrLf + ex.Source) + ControlChars.CrLf + ControlChars.CrLf + ex.StackTrace
            m_PARAM.m_bSuccess = False
        End Try
        RaiseEvent Stopped(m_PARAM.m_bSuccess)
    End Sub
    ''' <summary>
    ''' Each command that completes appends one entry to the results list, so result i matches
    ''' command i, and a Nothing command yields a Nothing result without counting as a failure. A
    ''' failed command sets the overall result to False, but the loop goes on, and only the last
    ''' failure's message is kept. Results are appended, so ClearData is needed between runs.
    ''' </summary>
    Public Function PerformFunction() As Boolean
        Dim iTotalCommands As Integer = m_PARAM.m_SQLDS_COMMANDS.Count
        Dim iCurrentCommand As Integer = 0
        Dim bSuccess As Boolean = True

        Dim theDs As DataSet = Nothing
        For Each szCommand As String In m_PARAM.m_SQLDS_COMMANDS
            iCurrentCommand = iCurrentCommand + 1
            ' For example, the second of three commands reports "Getting Data  ( 2 / 3 )".
            RaiseEvent StatusUpdate(String.Format("Getting Data  ( {0} / {1} )", iCurrentCommand, iTotalCommands))
            If (szCommand Is Nothing) Then
                theDs = Nothing
            Else

                Dim szError As String = Nothing

                Select Case (m_PARAM.m_AppData.DataSource)

                    Case AppData.SearchDataSource.MainServer

                        Try
                            theDs = m_PARAM.m_AppData.m_Lanletra.GetSqlDs(szCommand, m_PARAM.m_bAsBulk)
                        Catch exexp As Exception
                            theDs = Nothing
                            szError = exexp.Message
                        End Try

                    Case AppData.SearchDataSource.LongTermServer
                        Try
                            ' With the override set, a long-term search still queries the main
                            ' server connection.
                            If (m_PARAM.m_bMainServerQueryOverride) Then
                                theDs = m_PARAM.m_AppData.m_Lanletra.GetSqlDs(szCommand, m_PARAM.m_bAsBulk)
                            Else
                                theDs = m_PARAM.m_AppData.m_LanletraLTS.GetSqlDs(szCommand, m_PARAM.m_bAsBulk)
                            End If

                        Catch exexp As Exception
                            theDs = Nothing
                            szError = exexp.Message
                        End Try
                    Case AppData.SearchDataSource.ArchiveFile
                        ' There is no Try here: the archive reader signals failure by returning
                        ' Nothing and exposing LastError, and any exception it throws goes up to
                        ' Run.
                        theDs = m_PARAM.m_AppData.ArchiveFile.GetDataSet(szCommand)
                        If (theDs Is Nothing) Then
                            szError = m_PARAM.m_AppData.ArchiveFile.LastError
                        End If

                End Select

                ' A DataSet with no tables also counts as a failure, in which case szError can
                ' still be Nothing and the message ends after the colon.
                If (theDs Is Nothing OrElse theDs.Tables.Count = 0) Then
                    m_PARAM.m_AppData.m_szLastError = String.Format("Error Getting Data: {0}", szError)
                    bSuccess = False
                    theDs = Nothing
                End If
            End If
            m_PARAM.m_SQLDS_COMMANDS_RESULTS.Add(theDs)
        Next

        Return bSuccess
    End Function
End Class
