' Dialog for choosing which ticket parts to print; the caller sets m_AppData and the m_bPrint
' flags before showing it. Load copies the flags into the check boxes and hides or disables
' options by center name, user group and mapping availability. The CheckedChanged handlers keep
' dependent boxes consistent, and UpdateUI gates the OK button. When the form closes with OK, the
' box states are written back into the flags, so the next showing starts from the last choices.
Partial Public Class FormPrintTicket
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Must be assigned before the form loads, because Load reads it without a null check.
    ''' </summary>
    Public m_AppData As AppData = Nothing

    Public m_bPrintTicket As Boolean = True
    Public m_bPrintTicketDetails As Boolean = False
    Public m_bPrintTicketDeliveries As Boolean = False
    Public m_bPrintMemberContacts As Boolean = False
    Public m_bPrintTicketComments As Boolean = False

    Public m_bPrintMap As Boolean = False


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FormPrintTicket_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Disable unavailable options
        If (m_AppData.m_szCenterName = "USAS") Then

            'We currently (by default) want Trouble Tickets and Surveys not to show comments
            If (m_AppData.m_szUserIngroup.ToUpper.StartsWith("WEB") = True) Then
                CheckBoxComments.Visible = False    'USAS_Print_Comments
            End If

            ' For USAS the comments box starts disabled; checking ticket details enables it if it
            ' is visible.
            CheckBoxComments.Enabled = False
        Else
            'Only some TELs have personalized tickets
            CheckBoxComments.Visible = False    'USAS_Print_Comments
            CheckBoxComments.Enabled = False    'USAS_Print_Comments
        End If

        If (m_AppData.m_szCenterName = "UTAH") Then
            CheckBox_MemberContacts.Visible = True
            CheckBox_MemberContacts.Checked = m_bPrintMemberContacts
        Else
            CheckBox_MemberContacts.Visible = False
            CheckBox_MemberContacts.Checked = False
        End If

        'Set options to last options
        CheckBox_Ticket.Checked = m_bPrintTicket
        CheckBoxComments.Checked = m_bPrintTicketComments
        ' Setting this raises the details handler only if the value actually changes; that handler
        ' then forces deliveries on and toggles the comments box.
        CheckBox_TicketDetails.Checked = m_bPrintTicketDetails

        CheckBox_MemberDeliveries.Checked = m_bPrintTicketDeliveries
        CheckBox_Map.Checked = m_bPrintMap
        ' The saved map choice is applied first and then overridden, so it cannot stay checked
        ' when mapping is unavailable.
        If (m_AppData.m_bMappingAvailable = False) Then
            CheckBox_Map.Checked = False
            CheckBox_Map.Enabled = False
        End If


        Me.UpdateUI()

    End Sub

    Private Sub UpdateUI()

        CheckBox_TicketDetails.Enabled = CheckBox_Ticket.Checked

        ' OK needs the ticket or the map. Details, deliveries or contacts on their own leave OK
        ' disabled.
        If (CheckBox_Ticket.Checked = False And CheckBox_Map.Checked = False) Then
            btnOK.Enabled = False
        Else
            btnOK.Enabled = True
        End If

    End Sub

    Private Sub CheckBox_Ticket_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Ticket.CheckedChanged

        UpdateUI()

    End Sub

    Private Sub CheckBox_Map_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Map.CheckedChanged

        UpdateUI()

    End Sub

    Private Sub FormPrintTicket_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If (Me.DialogResult = DialogResult.OK) Then
            m_bPrintTicket = CheckBox_Ticket.Checked()
            m_bPrintTicketDetails = CheckBox_TicketDetails.Checked()

            ' Details imply deliveries, matching the details handler, which locks deliveries on.
            m_bPrintTicketDeliveries = (CheckBox_TicketDetails.Checked() Or CheckBox_MemberDeliveries.Checked())
            m_bPrintMemberContacts = CheckBox_MemberContacts.Checked()

            m_bPrintTicketComments = False
            If (CheckBox_TicketDetails.Checked() = True) Then
                ' A comments box that is checked but hidden or disabled still saves False, for
                ' example for a USAS user whose box was never enabled.
                If (CheckBoxComments.Visible And CheckBoxComments.Enabled And CheckBoxComments.Checked = True) Then
                    m_bPrintTicketComments = True
                End If
            End If

            m_bPrintMap = CheckBox_Map.Checked()
        End If

    End Sub

    Private Sub CheckBox_TicketDetails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_TicketDetails.CheckedChanged

        ' Details force deliveries on and lock that box. Unchecking details also clears and
        ' disables comments, since comments print only with details.
        If (CheckBox_TicketDetails.Checked = True) Then
            CheckBox_MemberDeliveries.Checked = True
            CheckBox_MemberDeliveries.Enabled = False
            If (CheckBoxComments.Visible = True) Then
                CheckBoxComments.Enabled = True
            End If
        Else
            CheckBox_MemberDeliveries.Enabled = True

            If (CheckBoxComments.Visible = True) Then
                CheckBoxComments.Enabled = False
                CheckBoxComments.Checked = False
            End If
        End If

    End Sub
End Class
