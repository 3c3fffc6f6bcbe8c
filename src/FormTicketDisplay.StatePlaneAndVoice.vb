' Converts latitude and longitude into plane coordinates using a Lambert conformal conic
' projection with fixed parallels, origin and meridian, and runs a play/stop toggle for a ticket's
' voice recording. VA_SPC rebuilds every projection constant on each call before projecting the
' one point. The recording is fetched once through a FormVoiceRecording dialog and cached in
' m_WAV_Recording. Whether it is playing is judged only from a start time and the ticket's length
' in seconds. Timer1 calls UpdateWavePlaying on every tick to refresh the button caption and the
' countdown label.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Drawing.Printing

Partial Public Class FormTicketDisplay
    Inherits System.Windows.Forms.Form

#Region "Cartographic"
    ' convert lat lng to lambert conformal conic plane coordinates ( east north )

    ' Execution (done each time a pt is requested)
    Public Sub VA_SPC(ByVal lat As Double, ByVal lng As Double, ByRef east As Double, ByRef north As Double)
        ' variables
        Dim phia As Double ' start parallel in radians
        Dim phib As Double ' stop parallel in radians
        Dim phi As Double ' mean of the standard parallels in radians
        Dim lambda As Double ' longitude standard meridian in radians
        Dim phif As Double ' latitude of origin in radians
        Dim phiP As Double ' latitude in radians
        Dim lambdaP As Double   ' longitude in radians
        Dim t As Double
        Dim tphib As Double, tphi As Double, tphif As Double, tphiP As Double
        Dim m As Double, mphia As Double, mphib As Double, mphi As Double, p1 As Double
        Dim FE As Double ' false easting
        Dim FN As Double   ' false northing
        Dim a As Double  ' ref ellipsoid eqt radius in meters
        Dim eccen As Double ' ref ellipisoid eccentricity
        Dim F3 As Double    'value needed to compute eccen
        Dim R As Double   'value needed to compute rprime
        Dim rprime As Double 'radius at the latitude of origin
        Dim s As Double ' intermediate variable
        Dim theta As Double ' intermediate variable
        Dim tempvar As Double   ' intermediate variable
        Dim xprime As Double, yprime As Double ' intermediate variables

        ' The two standard parallels, the latitude of origin and the central meridian are fixed
        ' here, and every result is measured from them. With both false offsets zero, an input of
        ' (36, -79.5) gives theta = 0 and yprime = rprime, so north = 0 and east = 0.
        phia = DegreesToRadians(37)
        phib = DegreesToRadians(39.5)
        phif = DegreesToRadians(36)
        lambda = DegreesToRadians(-79.5)
        FN = 0
        FE = 0
        ' The output is in the same unit as this equatorial radius, meters; eccen comes from F3
        ' through sqrt(2*F3 - F3^2).
        a = 6378137.0
        F3 = 0.003352810681225
        eccen = Math.Sqrt(2 * F3 - F3 * F3)
        phi = (phia + phib) / 2

        'Code to convert starts here, variables defined above.

        t = 0.5 * (Math.Log((1 + Math.Sin(phia)) / (1 - Math.Sin(phia))) - eccen * _
            Math.Log((1 + eccen * Math.Sin(phia)) / (1 - eccen * Math.Sin(phia))))
        p1 = eccen * Math.Sin(phia)
        mphia = Math.Sqrt(1 - p1 * p1)
        tphib = 0.5 * (Math.Log((1 + Math.Sin(phib)) / (1 - Math.Sin(phib))) - eccen * _
            Math.Log((1 + eccen * Math.Sin(phib)) / (1 - eccen * Math.Sin(phib))))
        p1 = eccen * Math.Sin(phib)
        mphib = Math.Sqrt(1 - p1 * p1)
        tphif = 0.5 * (Math.Log((1 + Math.Sin(phif)) / (1 - Math.Sin(phif))) - eccen * _
            Math.Log((1 + eccen * Math.Sin(phif)) / (1 - eccen * Math.Sin(phif))))
        tphi = 0.5 * (Math.Log((1 + Math.Sin(phi)) / (1 - Math.Sin(phi))) - eccen * _
            Math.Log((1 + eccen * Math.Sin(phi)) / (1 - eccen * Math.Sin(phi))))
        p1 = eccen * Math.Sin(phi)
        mphi = Math.Sqrt(1 - p1 * p1)
        m = Math.Sin(phi)
        ' m is the cone constant, taken from the log ratio of the two parallels' scale terms over
        ' the difference of their t values; this assignment replaces the Sin(phi) value set just
        ' above.
        m = Math.Log(mphib * Math.Cos(phia) / (mphia * Math.Cos(phib))) / _
            (tphib - t)
        ' R scales the cone so that distances along the first standard parallel come out true;
        ' rprime is the cone radius at the origin latitude.
        R = a * Math.Cos(phia) * Math.Exp(t * m) / (mphia * m)
        rprime = R / Math.Exp(tphif * m)
        xprime = R / Math.Exp(tphi * m)
        s = mphi * Math.Tan(phi * xprime) / a
        tempvar = rprime + FN - xprime

        phiP = DegreesToRadians(lat)
        lambdaP = DegreesToRadians(lng)
        tphiP = 0.5 * (Math.Log((1 + Math.Sin(phiP)) / (1 - Math.Sin(phiP))) - eccen * _
            Math.Log((1 + eccen * Math.Sin(phiP)) / (1 - eccen * Math.Sin(phiP))))
        ' yprime is the cone radius at the requested latitude, and theta is the angle around the
        ' cone from the central meridian.
        yprime = R / Math.Exp(tphiP * m)
        theta = (lambda - lambdaP) * m
        north = rprime + FN - yprime * Math.Cos(theta)
        east = FE + yprime * Math.Sin(theta)

        ' theta is built as (lambda - lambdaP), so a point east of the meridian gets a negative
        ' sine; negating east makes such points come out positive.
        east = -east
    End Sub

    Private Function DegreesToRadians(ByVal degrees As Double) As Double
        Return degrees * Math.PI / 180
    End Function
#End Region

#Region "Voice Recording"

    ''' <summary>
    ''' The click has three states: nothing downloaded yet, so fetch it and play; playing, so stop;
    ''' or downloaded but idle, so replay the cached buffer.
    ''' </summary>
    Private Sub btnVoiceRecording_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVoiceRecording.Click
        If m_WAV_Recording Is Nothing Then
            ' get from Server
            Dim formDownload As New FormVoiceRecording

            formDownload.m_szTicket = m_TicketData.GetTicketNumber
            formDownload.m_szClientName = m_TicketData.GetClientName
            formDownload.m_dtClientTime = m_TicketData.GetClientTime
            formDownload.m_nClientSecs = m_TicketData.GetClientSecs
            formDownload.m_VoiceRecordingServers = m_AppData.m_VoiceRecordingServers
            formDownload.ShowDialog(Me)
            If Not formDownload.m_bSuccess Then
                ' An error text that contains "500" after its first character is shown as "no
                ' recording" rather than as a failure.
                If formDownload.m_szError.IndexOf("500") > 0 Then
                    MsgBox("No voice recording found for this ticket.", MsgBoxStyle.Information)
                Else
                    MsgBox(formDownload.m_szError, MsgBoxStyle.Exclamation, "Failed")
                End If
            Else
                ' The buffer is cached, so later clicks replay it without going back to the
                ' server.
                m_WAV_Recording = formDownload.m_WavBuffer
                Sound.PlayWaveBuffer(m_WAV_Recording, 1)
                SetWavePlaying(True)
            End If
            formDownload.Dispose()
            formDownload = Nothing
        ElseIf IsWavePlaying() Then
            Sound.PlayStop(6)
            SetWavePlaying(False)
        Else
            Sound.PlayWaveBuffer(m_WAV_Recording, 1)
            SetWavePlaying(True)
        End If
    End Sub

    ''' <summary>
    ''' Playback state is kept only as a start time and a length taken from the ticket's client
    ''' seconds; nothing from Sound reports when playback ends.
    ''' </summary>
    Private Sub SetWavePlaying(ByVal bIsPlaying As Boolean)
        If bIsPlaying Then
            'initialise the end time
            m_WAV_PlayStarted = DateTime.Now
            m_WAV_PlayLength = TimeSpan.FromSeconds(m_TicketData.GetClientSecs)
        Else
            'have finished
            m_WAV_PlayStarted = DateTime.Now.Subtract(TimeSpan.FromSeconds(m_TicketData.GetClientSecs + 1))
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the current time is strictly after the start and strictly before
    ''' start + length.
    ''' </summary>
    Private Function IsWavePlaying() As Boolean
        If m_WAV_Recording Is Nothing Then
            Return False
        ElseIf Now <= m_WAV_PlayStarted Then
            Return False
        ElseIf Now >= m_WAV_PlayStarted.Add(m_WAV_PlayLength) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub UpdateWavePlaying()
        If m_WAV_Recording Is Nothing Then
            Return
        ElseIf IsWavePlaying() Then
            Label_RecordingTime.Visible = True
            btnVoiceRecording.Text = "Stop &Voice Recording"
            ' dts is the time left, so 90 seconds remaining shows as 00:01:30.
            Dim dts As TimeSpan = m_WAV_PlayStarted.Add(m_WAV_PlayLength).Subtract(Now)
            Label_RecordingTime.Text = String.Format("{0:D2}:{1:D2}:{2:D2}", dts.Hours, dts.Minutes, dts.Seconds)
        Else
            btnVoiceRecording.Text = "Play &Voice Recording"
            Label_RecordingTime.Text = "00:00:00"
            Label_RecordingTime.Visible = False
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.UpdateWavePlaying()
    End Sub
#End Region

    ''' <summary>
    ''' grids and polygons are untyped ArrayLists, so their elements need casting when read.
    ''' </summary>
    Private Structure MemberNotification
        Public code As String
        Public name As String
        Public grids As ArrayList
        Public polygons As ArrayList
    End Structure

    Private Structure collider
        Public name As String
        Public rect As RectangleF
    End Structure

End Class
