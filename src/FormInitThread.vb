Option Explicit On

Imports System.Threading

''' <summary>
''' Runs the startup steps on a separate thread named "Init_Thread". Its events are raised on that
''' thread, so handlers run off the UI thread.
''' </summary>
Public Class FormInitThread


    Public Event StatusUpdate(ByVal szStatus As String)
    Public Event Started()
    Public Event Stopped(ByVal bSuccess As Boolean)

    Private m_Thread As Thread
    Private m_InitParam As App_INIT_PARAMS = Nothing


    Sub New()
        'NOTE***
        '   Our event better get called OFF of the original thread or we've won nutin

        'NOTE***
        '   Make sure our event is called ONLY ONCE for status Updates or we'll be sorry

    End Sub

    Sub Start(ByVal theParam As App_INIT_PARAMS)

        Dim startInfo As ThreadStart


        ' Stored before the thread starts, because Run and PerformInit read it on the new thread.
        m_InitParam = theParam

        startInfo = New ThreadStart(AddressOf Run)
        'NOTE***   If this were AddressOf "Class::Function" in C++, you would be basically screwed since only Static functions can be pointed to in other classes


        m_Thread = New Thread(startInfo)
        m_Thread.Name = "Init_Thread"
        m_Thread.Start()

    End Sub

    ''' <summary>
    ''' Started always comes before Stopped, and Stopped is raised exactly once, whether PerformInit
    ''' returns or throws. A thrown exception leaves its message, source and stack trace in
    ''' m_szLastError.
    ''' </summary>
    Sub Run()
        Dim bRet As Boolean = False

        RaiseEvent Started()

        Try
            bRet = PerformInit()
        Catch exc As Exception
            m_InitParam.m_AppData.m_szLastError = exc.Message & vbCrLf & vbCrLf & exc.Source & vbCrLf & vbCrLf & exc.StackTrace
            bRet = False
        End Try

        RaiseEvent Stopped(bRet)

    End Sub


    ''' <summary>
    ''' The steps run in order and stop at the first failure, which returns False. Each failure
    ''' except LOAD_STARTUP_DATA sets its own m_szLastError text here.
    ''' </summary>
    Function PerformInit() As Boolean


        '==> BOOTSTRAP!

        Dim szReturnCode As String
        Dim szSql As String
        Dim ds As DataSet = Nothing


        'Try to locate the correct server    =================================================================================

        If (m_InitParam.m_bDoParsley = True) Then

            Dim bGotParsley As Boolean = False

            ' Up to 3 attempts to locate the server, stopping at the first success.
            For iTry As Integer = 1 To 3

                If Lanletra.ParsleyEx(m_InitParam.m_AppData.ServerHostname, m_InitParam.m_AppData.ServerPort, szReturnCode) = True Then
                    bGotParsley = True
                    Exit For
                End If

            Next

            If (bGotParsley = False) Then
                m_InitParam.m_AppData.m_szLastError = "Error Communicating With Server"
                GoTo RETURN_FALSE
            End If

        End If


        'Get our necessary server paths from the server ===========================================================

        'Do our Compression Startup
        RaiseEvent StatusUpdate("Loading " & "Compression Library")

        m_InitParam.m_AppData.GetLocalIPAddresses()


        'Get our ini settings into our lanletra object ================================================

        RaiseEvent StatusUpdate("Getting System Variables")

        Dim szResp As String = m_InitParam.m_AppData.m_Lanletra.GetCommand("GetIni;", True)

        'NOTE***
        '   If this function returns FALSE, then there was an error loading the settings
        If (m_InitParam.m_AppData.LOAD_LANLETRA_INI(szResp) = False) Then
            m_InitParam.m_AppData.m_szLastError = "Error Loading System Data"
            GoTo RETURN_FALSE
        End If


        'Get our startup data from the server ===========================================================================================

        RaiseEvent StatusUpdate("Loading System Data")

        szSql = m_InitParam.m_AppData.GET_STARTUP_SQL()

        Dim i As Integer


        'Ok, we only support loading up to 4 SETS of queries, so try it first then iterate 3 more times


        'Get Data
        For i = 1 To 4

            If (i > 1) Then RaiseEvent StatusUpdate("Loading System Data (Try " & CStr(i) & ")")

            ' Up to four attempts, stopping at the first valid DataSet. After four invalid
            ' results, the last one is still passed on, and LOAD_STARTUP_DATA decides.
            ds = m_InitParam.m_AppData.m_Lanletra.GetSqlDs(szSql, False)

            If HelperFunc.IsValidDataSet(ds) Then
                Exit For
            End If
        Next


        ' No error text is set here, so m_szLastError keeps whatever LOAD_STARTUP_DATA left.
        If (m_InitParam.m_AppData.LOAD_STARTUP_DATA(ds) = False) Then
            GoTo RETURN_FALSE
        End If


        ' On a long-term server the bootstrap replaces loading the response types. Response types
        ' are loaded only when the table exists.
        If (m_InitParam.m_AppData.m_bIsLongTermServer = True) Then

            RaiseEvent StatusUpdate("Connecting to Long-Term Server")

            m_InitParam.m_AppData.SetDataSource_LongTermServer_BOOTSTRAP()

        ElseIf (m_InitParam.m_AppData.HAVE_TICKET_TABLE("Response_Types", "") = True) Then
            szSql = "SELECT * FROM [Response_Types] ORDER BY [abbrev]"
            ds = m_InitParam.m_AppData.m_Lanletra.GetSqlDs(szSql, False)

            If (m_InitParam.m_AppData.LOAD_RESPONSE_TYPES(ds) = False) Then
                m_InitParam.m_AppData.m_szLastError = "Error Loading Response List"
                GoTo RETURN_FALSE
            End If
        End If


        ' A failed switch is not fatal: the user is told, and startup still returns True on the
        ' live server.
        If (m_InitParam.m_AppData.m_bSwitchToLTSAtStartup = True) Then
            RaiseEvent StatusUpdate("Switching to Long-Term Server ...")

            Dim UserName, Password As String

            UserName = m_InitParam.m_AppData.ServerUsername
            Password = m_InitParam.m_AppData.ServerPassword

            If (m_InitParam.m_AppData.SetDataSource_LongTermServer(UserName, Password, False) = False) Then
                Dim szMessage As String
                szMessage = String.Format("Unable to connect to Long-Term Server; Defaulting to Live server:{0}{0}{1}", vbCrLf, m_InitParam.m_AppData.m_szLastError)
                MsgBox(szMessage, MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxSetForeground)
            End If
        End If

        Return True


RETURN_FALSE:

        Return False

    End Function


    ''' <summary>
    ''' Returns False on any exception instead of throwing. With bAppend False, an existing file is
    ''' overwritten.
    ''' </summary>
    Private Overloads Function WriteFile(ByVal szFilename As String, ByVal bAppend As Boolean, ByVal bAddCrLf As Boolean, ByRef szText As String) As Boolean

        Dim fout As System.IO.StreamWriter

        Try
            fout = New System.IO.StreamWriter(szFilename, bAppend)
            If (bAddCrLf = True) Then
                fout.WriteLine(szText)
            Else
                fout.Write(szText)
            End If
            fout.Close()
        Catch exc As Exception
            Return False
        End Try

        Return True

    End Function

End Class
