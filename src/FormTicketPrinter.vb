' Shows a progress dialog while FormTicketPrinterThread prints the tickets described by m_PARAM.
' The form starts the thread on Load and gets Started, StatusUpdate, ProgressUpdate and Stopped
' events. Handlers called from another thread re-post themselves through BeginInvoke before they
' touch any control. Cancel only sets a flag on the shared parameter object, and the form closes
' when Stopped arrives.
Option Strict On
Option Explicit On 
Imports System.Drawing.Printing
Imports System.ComponentModel

Public Class FormTicketPrinter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Must be set, with m_TicketsDR filled, before the form loads, because Load reads its Count.
    ''' </summary>
    Public m_PARAM As FormTicketPrinterThreadParam = Nothing
    Private WithEvents m_PrinterThread As FormTicketPrinterThread = Nothing

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FormTicketPrinter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With one ticket there is nothing to cancel between tickets, so Cancel is disabled and
        ' the progress bar is hidden.
        btnCancel.Enabled = m_PARAM.m_TicketsDR.Count > 1
        If m_PARAM.m_TicketsDR.Count > 1 Then
            ' With a minimum of 1, progress positions are expected to run from 1 to the ticket
            ' count; assigning a value outside that range throws.
            ProgressBar1.Minimum = 1
            ProgressBar1.Maximum = m_PARAM.m_TicketsDR.Count
        Else
            ProgressBar1.Visible = False
        End If

        m_PrinterThread = New FormTicketPrinterThread

        m_PrinterThread.Start(m_PARAM)

    End Sub

    Private Sub FormTicketPrinter_OnStarted() Handles m_PrinterThread.Started
    End Sub

    ''' <summary>
    ''' bSuccess is not used; the dialog closes whether or not printing succeeded.
    ''' </summary>
    Private Sub FormTicketPrinter_OnStopped(ByVal bSuccess As Boolean) Handles m_PrinterThread.Stopped
        If Me.InvokeRequired Then
            ' Re-enters this same handler on the UI thread with the same argument.
            Me.BeginInvoke(New Action(Of Boolean)(AddressOf FormTicketPrinter_OnStopped), bSuccess)
            Return
        End If
        Me.Close()
    End Sub

    Private Sub FormTicketPrinter_OnStatusUpdate(ByVal szStatus As String) Handles m_PrinterThread.StatusUpdate
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String)(AddressOf FormTicketPrinter_OnStatusUpdate), szStatus)
            Return
        End If
        labelStatus.Text = szStatus
    End Sub

    Private Sub FormTicketPrinter_OnProgressUpdate(ByVal nPos As Integer, ByVal nMax As Integer) Handles m_PrinterThread.ProgressUpdate
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Integer, Integer)(AddressOf FormTicketPrinter_OnProgressUpdate), nPos, nMax)
            Return
        End If
        If ProgressBar1.Visible Then ProgressBar1.Value = nPos
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        btnCancel.Enabled = False
        ' The worker shares this object, so setting the flag is the only way the form signals a
        ' stop.
        m_PARAM.m_bCancelOperation = True
    End Sub

End Class


''' <summary>
''' Options and data passed from the dialog to the printing thread; the cancel flag is written by
''' the form while the thread is running.
''' </summary>
Public Class FormTicketPrinterThreadParam

    Public m_AppData As AppData = Nothing

    Public m_TicketsDR As ArrayList = Nothing
    Public m_bCancelOperation As Boolean
    Public m_bPrintTicket As Boolean = True
    Public m_bPrintDetails As Boolean
    Public m_bPrintDeliveries As Boolean
    Public m_bPrintMemberContacts As Boolean
    Public m_bPrintInHouseComments As Boolean
    Public m_bPrintMap As Boolean
    Public m_szLTSDB As String

    Public m_PrintDocument As PrintDocument = Nothing

    ''' <summary>
    ''' By default the ticket and details print and the other sections do not; each instance gets
    ''' its own new PrintDocument.
    ''' </summary>
    Public Sub New()
        m_bCancelOperation = False
        m_PrintDocument = New PrintDocument
        m_bPrintDetails = True
        m_bPrintMemberContacts = False
        m_bPrintMap = False
        m_szLTSDB = ""
    End Sub

End Class
