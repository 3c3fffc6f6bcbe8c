' A modal dialog that collects ticket print options and, when closed with OK, copies them into a
' CPrintSelection. The caller must set m_AppData and m_PrintSelection before showing it. The
' caller also sets m_nSelectionCount, which decides whether the selection-only option is usable.
' Load shows or hides options by the center name in m_AppData. UpdateUI ties the details and map
' boxes to the print-tickets radio button, and the details box forces deliveries on. Closing
' writes the control states back only on OK.
Option Strict Off
Option Explicit On
Public Class FormPrintTicketSelection

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	Public m_AppData As AppData = Nothing
	''' <summary>
	''' Zero clears and disables the selection-only box at load.
	''' </summary>
	Public m_nSelectionCount As Integer = 0
    Public m_PrintSelection As CPrintSelection = Nothing

    Private Sub FormPrintTicketSelection_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' For USAS the comments box starts disabled but, unless hidden for a WEB group, can later
        ' be enabled by the details handler. Elsewhere it is hidden, so that handler never touches
        ' it.
        If (m_AppData.m_szCenterName = "USAS") Then
            'comments are not yet available -- leave disabled until done
            'only in this center's setup...else, comments may not exist in the system
            If (m_AppData.m_szUserIngroup.ToUpper.StartsWith("WEB") = True) Then
                CheckBoxComments.Visible = False
            End If
            CheckBoxComments.Enabled = False
        Else
            CheckBoxComments.Visible = False
            CheckBoxComments.Enabled = False
        End If

        If (m_AppData.m_szCenterName = "UTAH") Then
            CheckBoxMemberContacts.Visible = True
        Else
            ' Forcing it unchecked makes Closing record no member contacts for other centers.
            CheckBoxMemberContacts.Visible = False
            CheckBoxMemberContacts.Enabled = False
            CheckBoxMemberContacts.Checked = False
        End If

        If m_nSelectionCount = 0 Then
            CheckBoxSelectionOnly.Checked = False
            CheckBoxSelectionOnly.Enabled = False
        End If

        ' Sets the initial enabled state of the details and map boxes from the current radio
        ' choice.
        UpdateUI()
    End Sub

    Private Sub FormPrintTicketSelection_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If DialogResult = Windows.Forms.DialogResult.OK Then
            m_PrintSelection.m_bPrintTicketList = RadioButtonPrintList.Checked
            m_PrintSelection.m_bPrintTickets = RadioButtonPrintTickets.Checked
            m_PrintSelection.m_bIncludeDetails = CheckBoxDetails.Checked
            ' Deliveries are included whenever details are, matching the details handler that
            ' checks and locks deliveries.
            m_PrintSelection.m_bIncludeMemberDeliveries = (CheckBoxDeliveries.Checked Or CheckBoxDetails.Checked)
            m_PrintSelection.m_bIncludeMemberContacts = CheckBoxMemberContacts.Checked
            ' Comments count only when details are checked and the box is visible. For example, if
            ' details are unchecked, the result is False even if comments was checked.
            If CheckBoxDetails.Checked Then
                If CheckBoxComments.Visible Then
                    m_PrintSelection.m_bIncludeInHouseComments = CheckBoxComments.Checked
                Else
                    m_PrintSelection.m_bIncludeInHouseComments = False
                End If
            Else
                m_PrintSelection.m_bIncludeInHouseComments = False
            End If
            m_PrintSelection.m_bIncludeMap = CheckBoxMap.Checked
            m_PrintSelection.m_bPrintSelectionOnly = CheckBoxSelectionOnly.Checked
        End If
    End Sub

    Private Sub UpdateUI()
        ' Lets the radio handlers run harmlessly while m_AppData is still unset.
        If m_AppData Is Nothing Then
            Return
        End If
        CheckBoxDetails.Enabled = RadioButtonPrintTickets.Checked

        ' Without mapping, the map box stays cleared and disabled for either radio choice.
        If m_AppData.m_bMappingAvailable Then
            CheckBoxMap.Enabled = RadioButtonPrintTickets.Checked
        Else
            CheckBoxMap.Checked = False
            CheckBoxMap.Enabled = False
        End If
    End Sub

    Private Sub RadioButtonPrintTickets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPrintTickets.CheckedChanged
        UpdateUI()
    End Sub

    Private Sub RadioButtonPrintList_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPrintList.CheckedChanged
        UpdateUI()
    End Sub

    Private Sub CheckBoxDetails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDetails.CheckedChanged
        ' Checking details locks deliveries on. Unchecking unlocks deliveries but leaves them
        ' checked, while comments are cleared and disabled.
        If CheckBoxDetails.Checked Then
            CheckBoxDeliveries.Checked = True
            CheckBoxDeliveries.Enabled = False
            If CheckBoxComments.Visible Then
                CheckBoxComments.Enabled = True
            End If
        Else
            CheckBoxDeliveries.Enabled = True
            If CheckBoxComments.Visible Then
                CheckBoxComments.Enabled = False
                CheckBoxComments.Checked = False
            End If
        End If
    End Sub
End Class
