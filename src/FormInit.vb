''' <summary>
''' Shows a startup progress form that runs a FormInitThread with the form's AppData and
''' m_bDoParsley flag, and closes itself when that thread reports it has stopped. The thread is not
''' started in Load but on the first timer tick, after Load has returned and the message loop is
''' running. Status and completion events may arrive off the UI thread and are re-posted with
''' BeginInvoke before any control is touched.
''' </summary>
Public Class FormInit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public m_AppData As AppData = Nothing
    Public m_bSuccess As Boolean = False
    Public m_bDoParsley As Boolean = True
    Public WithEvents m_InitThread As FormInitThread = Nothing

    Private Sub FormInit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Disabling the timer first keeps a later tick from starting a second init thread.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        ' A fresh parameter object copies the form's settings as they stand at the moment the work
        ' starts.
        Dim theInitParam As App_INIT_PARAMS = New App_INIT_PARAMS
        theInitParam.m_AppData = Me.m_AppData
        theInitParam.m_bDoParsley = Me.m_bDoParsley
        m_InitThread = New FormInitThread
        m_InitThread.Start(theInitParam)

    End Sub

    Private Sub FormInitThread_OnStarted() Handles m_InitThread.Started

    End Sub
    Private Sub FormInitThread_OnStopped(ByVal bSuccess As Boolean) Handles m_InitThread.Stopped
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Boolean)(AddressOf FormInitThread_OnStopped), bSuccess)
            Return
        End If
        m_bSuccess = bSuccess
        Me.Close()
    End Sub
    Private Sub FormInitThread_OnStatusUpdate(ByVal szStatus As String) Handles m_InitThread.StatusUpdate
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String)(AddressOf FormInitThread_OnStatusUpdate), szStatus)
            Return
        End If
        labelStatus.Text = szStatus
    End Sub
End Class

Public Class App_INIT_PARAMS
    Public m_bDoParsley As Boolean
    Public m_AppData As AppData = Nothing
End Class
