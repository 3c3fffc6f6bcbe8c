Partial Class FormPrintTicketSelection
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents CheckBoxDetails As System.Windows.Forms.CheckBox
	Friend WithEvents RadioButtonPrintList As System.Windows.Forms.RadioButton
	Friend WithEvents RadioButtonPrintTickets As System.Windows.Forms.RadioButton
	Friend WithEvents CheckBoxMap As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxComments As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMemberContacts As System.Windows.Forms.CheckBox
	Friend WithEvents CheckBoxDeliveries As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSelectionOnly As System.Windows.Forms.CheckBox

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CheckBoxDetails = New System.Windows.Forms.CheckBox
        Me.RadioButtonPrintList = New System.Windows.Forms.RadioButton
        Me.RadioButtonPrintTickets = New System.Windows.Forms.RadioButton
        Me.CheckBoxMap = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.CheckBoxSelectionOnly = New System.Windows.Forms.CheckBox
        Me.CheckBoxComments = New System.Windows.Forms.CheckBox
        Me.CheckBoxMemberContacts = New System.Windows.Forms.CheckBox
        Me.CheckBoxDeliveries = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'CheckBoxDetails
        '
        Me.CheckBoxDetails.Location = New System.Drawing.Point(40, 80)
        Me.CheckBoxDetails.Name = "CheckBoxDetails"
        Me.CheckBoxDetails.Size = New System.Drawing.Size(136, 16)
        Me.CheckBoxDetails.TabIndex = 2
        Me.CheckBoxDetails.Text = "Include Ticket Details"
        '
        'RadioButtonPrintList
        '
        Me.RadioButtonPrintList.Location = New System.Drawing.Point(24, 16)
        Me.RadioButtonPrintList.Name = "RadioButtonPrintList"
        Me.RadioButtonPrintList.Size = New System.Drawing.Size(152, 24)
        Me.RadioButtonPrintList.TabIndex = 0
        Me.RadioButtonPrintList.Text = "Print Ticket List"
        '
        'RadioButtonPrintTickets
        '
        Me.RadioButtonPrintTickets.Checked = True
        Me.RadioButtonPrintTickets.Location = New System.Drawing.Point(24, 48)
        Me.RadioButtonPrintTickets.Name = "RadioButtonPrintTickets"
        Me.RadioButtonPrintTickets.Size = New System.Drawing.Size(152, 24)
        Me.RadioButtonPrintTickets.TabIndex = 1
        Me.RadioButtonPrintTickets.TabStop = True
        Me.RadioButtonPrintTickets.Text = "Print Tickets"
        '
        'CheckBoxMap
        '
        Me.CheckBoxMap.Location = New System.Drawing.Point(40, 104)
        Me.CheckBoxMap.Name = "CheckBoxMap"
        Me.CheckBoxMap.Size = New System.Drawing.Size(104, 16)
        Me.CheckBoxMap.TabIndex = 4
        Me.CheckBoxMap.Text = "Include Map"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(232, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(232, 36)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "&Cancel"
        '
        'CheckBoxSelectionOnly
        '
        Me.CheckBoxSelectionOnly.Checked = True
        Me.CheckBoxSelectionOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSelectionOnly.Location = New System.Drawing.Point(24, 152)
        Me.CheckBoxSelectionOnly.Name = "CheckBoxSelectionOnly"
        Me.CheckBoxSelectionOnly.Size = New System.Drawing.Size(232, 16)
        Me.CheckBoxSelectionOnly.TabIndex = 6
        Me.CheckBoxSelectionOnly.Text = "Print Selected Tickets Only"
        '
        'CheckBoxComments
        '
        Me.CheckBoxComments.Location = New System.Drawing.Point(40, 128)
        Me.CheckBoxComments.Name = "CheckBoxComments"
        Me.CheckBoxComments.Size = New System.Drawing.Size(88, 16)
        Me.CheckBoxComments.TabIndex = 5
        Me.CheckBoxComments.Text = "Comments"
        '
        'CheckBoxMemberContacts
        '
        Me.CheckBoxMemberContacts.Location = New System.Drawing.Point(184, 104)
        Me.CheckBoxMemberContacts.Name = "CheckBoxMemberContacts"
        Me.CheckBoxMemberContacts.Size = New System.Drawing.Size(120, 16)
        Me.CheckBoxMemberContacts.TabIndex = 3
        Me.CheckBoxMemberContacts.Text = "Member Contacts"
        '
        'CheckBoxDeliveries
        '
        Me.CheckBoxDeliveries.Location = New System.Drawing.Point(184, 80)
        Me.CheckBoxDeliveries.Name = "CheckBoxDeliveries"
        Me.CheckBoxDeliveries.Size = New System.Drawing.Size(120, 16)
        Me.CheckBoxDeliveries.TabIndex = 9
        Me.CheckBoxDeliveries.Text = "Member Deliveries"
        '
        'FormPrintTicketSelection
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(314, 176)
        Me.Controls.Add(Me.CheckBoxDeliveries)
        Me.Controls.Add(Me.CheckBoxMemberContacts)
        Me.Controls.Add(Me.CheckBoxComments)
        Me.Controls.Add(Me.CheckBoxSelectionOnly)
        Me.Controls.Add(Me.RadioButtonPrintTickets)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.CheckBoxMap)
        Me.Controls.Add(Me.RadioButtonPrintList)
        Me.Controls.Add(Me.CheckBoxDetails)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormPrintTicketSelection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print Selection"
        Me.ResumeLayout(False)

    End Sub
End Class
