' Downloads a WAV recording on a background thread while this dialog shows status and progress,
' then closes itself and leaves the outcome in public fields. The load handler starts the worker,
' which tries each server in m_VoiceRecordingServers in order until one download succeeds. Every
' UI update from the worker goes through OnStatusUpdate, OnProgress or OnFinished, and each of
' these re-posts itself to the UI thread. m_bCancel is the only signal from the UI to the worker.
' Closing stays blocked while m_Thread is non-Nothing, which lasts until OnFinished has joined the
' worker.
Imports System.Threading

Public Class FormVoiceRecording

    Private Delegate Sub OnFinishedDelegate(ByVal bSuccess As Boolean, ByVal szErrorMessage As String)
    Private Delegate Sub OnStatusUpdateDelegate(ByVal szStatus As String)
    Private Delegate Sub OnProgressDelegate(ByVal nPercent As Integer)

    Public m_szTicket As String = String.Empty
    Public m_szClientName As String = String.Empty
    Public m_dtClientTime As Date = Nothing
    Public m_nClientSecs As Integer = 1
    Public m_VoiceRecordingServers() As String

    ''' <summary>
    ''' Results for the code that showed the form; m_WavBuffer is set only on success, and m_szError
    ''' holds the last failure message.
    ''' </summary>
    Public m_bSuccess As Boolean = False
    Public m_szError As String = String.Empty
    Public m_WavBuffer() As Byte = Nothing

    Private m_Thread As Thread = Nothing
    ''' <summary>
    ''' Set by the Cancel button and polled by the worker only between read chunks, so a pending
    ''' connection attempt is not interrupted.
    ''' </summary>
    Private m_bCancel As Boolean = False

    Private Sub FormVoiceRecording_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Thread = New Thread(AddressOf _BACKGROUND_GetVoiceRecording)
        m_Thread.Start()
    End Sub

    Private Sub FormVoiceRecording_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' m_Thread is cleared only in OnFinished, so the window cannot close, even at the user's
        ' request, until the worker has reported back.
        If m_Thread IsNot Nothing Then
            e.Cancel = True
            MsgBox("Please wait for current operation to complete.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly)
            Return
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bCancel = True
        btnCancel.Enabled = False
        Label_Status.Text = "Cancelling, one moment please..."
    End Sub

    Private Sub OnFinished(ByVal bSuccess As Boolean, ByVal szErrorMessage As String)
        If Me.InvokeRequired Then
            ' BeginInvoke posts the call to the UI thread without waiting, so the worker can
            ' return and end.
            BeginInvoke(New OnFinishedDelegate(AddressOf OnFinished), bSuccess, szErrorMessage)
            Return
        End If

        ' The worker calls OnFinished as its last step, so Join only waits for it to unwind;
        ' clearing m_Thread afterwards lets the Closing handler allow Me.Close.
        m_Thread.Join()
        m_Thread = Nothing

        btnCancel.Enabled = False

        m_bSuccess = bSuccess
        m_szError = szErrorMessage

        Me.Close()
    End Sub

    Private Sub OnStatusUpdate(ByVal szStatus As String)
        If Me.InvokeRequired Then
            BeginInvoke(New OnStatusUpdateDelegate(AddressOf OnStatusUpdate), szStatus)
            Return
        End If

        Label_Status.Text = szStatus
    End Sub

    Private Sub OnProgress(ByVal nPercent As Integer)
        If Me.InvokeRequired Then
            BeginInvoke(New OnProgressDelegate(AddressOf OnProgress), nPercent)
            Return
        End If

        ProgressBar1.Value = nPercent
    End Sub

    Private Sub _BACKGROUND_GetVoiceRecording()
        Dim bSuccess As Boolean = False
        Dim szError As String = String.Empty

        Try
            Dim szClientTime As String = "yyMMddHHmmss"
            For Each szServer As String In m_VoiceRecordingServers
                OnStatusUpdate("Loading voice recording from " & szServer & " ...")

                ' The key joins the client name, the time as twelve digits in yyMMddHHmmss form
                ' and the seconds with colons; its ASCII bytes are Base64-encoded into the path,
                ' followed by m_szTicket and .wav.
                Dim szKey As String = String.Format("{0}:{1}:{2}", m_szClientName, m_dtClientTime.ToString(szClientTime), m_nClientSecs.ToString())
                Dim szURL As String = "http://" & szServer & "/" & _
                        Convert.ToBase64String((New System.Text.ASCIIEncoding()).GetBytes(szKey)) & _
                                                                            "/" & m_szTicket & ".wav"

                Dim objRequest As System.Net.HttpWebRequest
                objRequest = System.Net.WebRequest.Create(szURL)
                With objRequest
                    .ContentType = "application/x-www-form-urlencoded"
                    .Method = "GET"
                End With

                Dim objResponse As System.Net.HttpWebResponse = Nothing
                Dim bSuccessfulRequest As Boolean = False
                Try
                    objResponse = objRequest.GetResponse()
                    bSuccessfulRequest = True
                Catch ex As Exception
                    szError = ex.Message
                    bSuccess = False
                    Exit Try
                End Try


                If bSuccessfulRequest Then
                    Dim ReadStream As System.IO.Stream = objResponse.GetResponseStream()

                    ' ContentLength is -1 when the server sends none; then the loop runs until
                    ' Read returns 0, and no progress is shown.
                    Dim nLength As Long = objResponse.ContentLength
                    Dim WavStream As New System.IO.MemoryStream()
                    Dim ReadBuffer(8191) As Byte
                    Dim nOffset As Long = 0
                    Do
                        Dim nRead As Integer = ReadStream.Read(ReadBuffer, 0, ReadBuffer.Length)
                        If nRead <= 0 Then Exit Do
                        WavStream.Write(ReadBuffer, 0, nRead)
                        nOffset += nRead
                        If m_bCancel Then Exit Do

                        If nLength > 0 Then
                            ' For example, 4096 of 16384 bytes gives 25; clamping keeps the bar
                            ' within 0 to 100.
                            Dim nPercent As Integer = CInt(100.0 * (CDbl(nOffset) / CDbl(nLength)))
                            If nPercent < 0 Then nPercent = 0
                            If nPercent > 100 Then nPercent = 100
                            OnProgress(nPercent)
                        End If
                    Loop While nLength < 0 OrElse nOffset < nLength

                    ReadStream.Close()
                    ReadStream = Nothing

                    objResponse.Close()
                    objResponse = Nothing

                    objRequest = Nothing

                    ' Exit Try here leaves the outer Try, so no further servers are tried after a
                    ' cancel.
                    If m_bCancel Then
                        bSuccess = False
                        szError = "Download cancelled by user."
                        Exit Try
                    End If

                    ' A length mismatch throws to the outer Catch, which also ends the server loop
                    ' instead of trying the next server.
                    If nLength >= 0 AndAlso nOffset <> nLength Then
                        Throw New System.IO.IOException("The voice recording download was incomplete.")
                    End If

                    OnStatusUpdate("Recording loaded.")

                    bSuccess = True
                    m_WavBuffer = WavStream.ToArray()

                End If

                If bSuccess Then Exit For

            Next

        Catch ex As Exception
            ' Any exception ends the whole attempt, and OnFinished still runs afterwards.
            bSuccess = False
            szError = ex.Message
            Exit Try
        End Try

        OnFinished(bSuccess, szError)
    End Sub

End Class
