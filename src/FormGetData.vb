''' <summary>
''' Shows a progress form while a FormGetDataThread runs the queries held in m_PARAM on a worker
''' thread. Status text and the final result arrive as events, are moved onto the UI thread, and the
''' form closes itself once the worker reports that it has stopped.
''' </summary>
Public Class FormGetData

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Must be assigned before the form loads, because Load hands it straight to the worker; the
    ''' retrieved DataSets end up in its result list.
    ''' </summary>
    Public m_PARAM As FormGetDataThreadParam = Nothing
    Public m_szOperationText As String = "Retrieving Data"
    Public m_bSuccess As Boolean = False
    Public m_szLastError As String = ""

    Public WithEvents m_GetDataThread As FormGetDataThread = Nothing

    Private Sub FormGetData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label_Operation.Text = m_szOperationText
        m_GetDataThread = New FormGetDataThread
        m_GetDataThread.Start(m_PARAM)
    End Sub
    Private Sub FormGetDataThread_OnStarted() Handles m_GetDataThread.Started

    End Sub
    ''' <summary>
    ''' Raised on the worker thread, so the call is re-posted through BeginInvoke and runs again on
    ''' the UI thread, where InvokeRequired is false and the form may be closed.
    ''' </summary>
    Private Sub FormGetDataThread_OnStopped(ByVal bSuccess As Boolean) Handles m_GetDataThread.Stopped
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Boolean)(AddressOf FormGetDataThread_OnStopped), bSuccess)
            Return
        End If
        m_bSuccess = bSuccess
        Me.Close()
    End Sub
    Private Sub FormGetDataThread_OnStatusUpdate(ByVal szStatus As String) Handles m_GetDataThread.StatusUpdate
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String)(AddressOf FormGetDataThread_OnStatusUpdate), szStatus)
            Return
        End If
        labelStatus.Text = szStatus
    End Sub
End Class
